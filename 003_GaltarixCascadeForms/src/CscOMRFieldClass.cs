/*
 * Wraps a creatable COM OMR field object. It reports its border zone and inner zone as four out
 * edges and accepts a marked zone as four edges.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using Microsoft.Win32;

	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("FDB86C1A-6011-4C74-83E3-0856A13B6E1E")]
	[ComImport]
	public class CscOMRFieldClass : ICscOMRField, CscOMRField
	{
		/// <summary>
		/// Zones here use left, top, right and bottom edges, unlike the left, top, width and height
		/// form that CscOMRProcessing uses.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(3)]
		public extern virtual void GetBorderZone([Out] out int pLeft, [Out] out int pTop, [Out] out int pRight, [Out] out int pBottom);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(4)]
		public extern virtual void GetInnerZone([Out] out int pLeft, [Out] out int pTop, [Out] out int pRight, [Out] out int pBottom);
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void SetMarkedZone([In] int Left, [In] int Top, [In] int Right, [In] int Bottom);
	}
}
