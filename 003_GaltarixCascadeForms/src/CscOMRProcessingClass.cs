/*
 * Wraps a creatable COM object for OMR work on an image and a rectangle given as left, top, width
 * and height. It covers border lookup and removal, automatic border fitting, and a status check on
 * a large OMR zone. GetOMRResults evaluates a CscOMRFields collection with a CscCheckedOMRBoxes
 * option. The rectangle is passed by ref with In and Out, so each call reads it and may write a
 * result back into the same variables.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using Microsoft.Win32;

	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("0F7F8142-8388-439B-BCBB-C81EDC3D39FA")]
	[ComImport]
	public class CscOMRProcessingClass : ICscOMRProcessing, CscOMRProcessing
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1)]
		public extern virtual void GetBorderRect([In] [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [In] [Out] ref int pLeft, [In] [Out] ref int pTop, [In] [Out] ref int pWidth, [In] [Out] ref int pHeight);
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void RemoveBorder([In] [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [In] [Out] ref int pLeft, [In] [Out] ref int pTop, [In] [Out] ref int pWidth, [In] [Out] ref int pHeight);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(3)]
		public extern virtual void GetOMRResults([In] [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [In] [MarshalAs(UnmanagedType.Interface)] CscOMRFields pOMRFields, [In] bool bSameSize, [In] CscCheckedOMRBoxes options);
		/// <summary>
		/// Each side has its own expand switch and threshold, given in left, right, top, bottom
		/// order. These are followed by bFormsOut and the in/out rectangle.
		/// </summary>
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void DoAutomaticBorderFit([In] [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [In] bool bExpandLeft, [In] double dLeftExpansionThreshold, [In] bool bExpandRight, [In] double dRightExpansionThreshold, [In] bool bExpandTop, [In] double dTopExpansionThreshold, [In] bool bExpandBottom, [In] double dBottomExpansionThreshold, [In] bool bFormsOut, [In] [Out] ref int pLeft, [In] [Out] ref int pTop, [In] [Out] ref int pWidth, [In] [Out] ref int pHeight);
		/// <summary>
		/// pbStatus returns the status by ref, alongside the in/out rectangle.
		/// </summary>
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void GetLargeOMRZoneStatus([In] [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, [In] [Out] ref int pLeft, [In] [Out] ref int pTop, [In] [Out] ref int pWidth, [In] [Out] ref int pHeight, ref bool pbStatus);
	}
}
