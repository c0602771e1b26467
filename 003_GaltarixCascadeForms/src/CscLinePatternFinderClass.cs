/*
 * Wraps a creatable COM object that searches an image region for line patterns of a chosen
 * CscLinePatternType. The region is given as left, top, width and height. Results are read back by
 * index as CscLinePatternInfo objects. Clear and Find act on result state that the COM object
 * holds between calls.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using Microsoft.Win32;

	[Guid("C4D42B6B-41F8-4134-939D-B6F142FCAF13")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class CscLinePatternFinderClass : ICscLinePatternFinder, CscLinePatternFinder
	{
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Clear();
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Find(CscLinePatternType Type, [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual CscLinePatternInfo GetLinePattern(int Index);
		/// <summary>
		/// Both line infos are input only. The intersection point comes back through the two out
		/// parameters, so the caller doesn't need to initialize them.
		/// </summary>
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void IntersectLines([In] [MarshalAs(UnmanagedType.Interface)] CscLineInfo pHorLineInfo, [In] [MarshalAs(UnmanagedType.Interface)] CscLineInfo pVerLineInfo, [Out] out int pX, [Out] out int pY);
	}
}
