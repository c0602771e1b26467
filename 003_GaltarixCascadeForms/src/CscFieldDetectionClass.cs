/*
 * Wraps a creatable COM field-detection object. It takes a reference image and sample images, each
 * paired with an OCR file name, then runs field or label detection. It keeps an indexed list of
 * CscFieldInfo objects that callers can read, add, update, delete and sort. Images, the rectangle,
 * patterns and the field list all stay in the COM object between calls, so each method acts on
 * what earlier calls left there. The class names _ICscFieldDetectionEvents as its event source and
 * also implements the matching _Event interface, so managed code can attach handlers to COM
 * events.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	/// <summary>
	/// ComSourceInterfaces takes a null-separated list of interface names, and the trailing \0\0
	/// ends that list.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("9244F7E5-F995-4EFE-B5A3-84403D42F0FF")]
	[ComSourceInterfaces("Galtarix.Cascade.Forms._ICscFieldDetectionEvents\0\0")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class CscFieldDetectionClass : ICscFieldDetection, CscFieldDetection, _ICscFieldDetectionEvents_Event
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1)]
		public extern virtual void SetReferenceImage([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [MarshalAs(UnmanagedType.BStr)] string OCRFilename);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(2)]
		public extern virtual void AddSampleImage([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [MarshalAs(UnmanagedType.BStr)] string OCRFilename);
		/// <summary>
		/// SpecialName marks this as the get accessor of an indexed SampleOCRResult property. It
		/// returns a BSTR string for the sample at Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(7)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[SpecialName]
		public extern virtual string get_SampleOCRResult(int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(8)]
		public extern virtual void Clear();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(9)]
		public extern virtual void DetectFields();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual CscFieldInfo GetField(int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(16)]
		public extern virtual void AddField([MarshalAs(UnmanagedType.Interface)] CscFieldInfo pFieldInfo);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(17)]
		public extern virtual void UpdateField(int Index, [MarshalAs(UnmanagedType.Interface)] CscFieldInfo pFieldInfo);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(18)]
		public extern virtual void DeleteField(int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(19)]
		public extern virtual void SortFields();
		/// <summary>
		/// The rectangle is given as left, top, width and height rather than right and bottom
		/// edges, the same form that SetPattern and DetectPatterns use.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(20)]
		public extern virtual void SetRectangle(int Left, int Top, int Width, int Height);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(21)]
		public extern virtual void DetectLabels();
		/// <summary>
		/// Returns the same interface that CscDebugInfoClass implements, so its images and
		/// XDocuments can be listed by index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(27)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual CscDebugInfo GetDebugInfo();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(29)]
		public extern virtual void SetPattern([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(30)]
		public extern virtual void DetectPatterns([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
	}
}
