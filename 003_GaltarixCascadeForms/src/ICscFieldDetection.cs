/*
 * Declares the engine's field detector as a COM interface. Images go in beside OCR file names, and
 * detection runs through DetectFields, DetectLabels and DetectPatterns. Fields are then read,
 * added, updated, deleted and sorted by index. Calls go through the vtable, so each member's place
 * in the declaration order, not its DispId, picks the native method, and reordering or inserting
 * members changes what runs.
 */
namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	[ComImport]
	[TypeLibType(4288)]
	[Guid("BC1E88CC-60E4-422E-AAF9-AC7DE7C1D5FC")]
	public interface ICscFieldDetection
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		void SetReferenceImage([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [MarshalAs(UnmanagedType.BStr)] string OCRFilename);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		void AddSampleImage([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [MarshalAs(UnmanagedType.BStr)] string OCRFilename);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(7)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[SpecialName]
		string get_SampleOCRResult(int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(8)]
		void Clear();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(9)]
		void DetectFields();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CscFieldInfo GetField(int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(16)]
		void AddField([MarshalAs(UnmanagedType.Interface)] CscFieldInfo pFieldInfo);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(17)]
		void UpdateField(int Index, [MarshalAs(UnmanagedType.Interface)] CscFieldInfo pFieldInfo);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(18)]
		void DeleteField(int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(19)]
		void SortFields();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(20)]
		void SetRectangle(int Left, int Top, int Width, int Height);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(21)]
		void DetectLabels();
		/// <summary>
		/// Returns the coclass interface CscDebugInfo, whose members are those of ICscDebugInfo.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(27)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CscDebugInfo GetDebugInfo();
		/// <summary>
		/// SetPattern and DetectPatterns each take an image and a rectangle given as Left, Top,
		/// Width and Height, while SetRectangle takes only the rectangle.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(29)]
		void SetPattern([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		void DetectPatterns([MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
	}
}
