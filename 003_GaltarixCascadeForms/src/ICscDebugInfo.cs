/*
 * Declares the engine's debug-info object as a COM interface. GetImageCount and GetXDocCount say
 * how many images and XDocs it holds. The getters that take Index return each object, or its name
 * as a BSTR marshalled to string.
 */
namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	[ComImport]
	[TypeLibType(4288)]
	[Guid("8CFBDEF0-ADB7-4C02-9574-37DB39C63E25")]
	public interface ICscDebugInfo
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		int GetImageCount();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ICscImage GetImage([In] int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetImageName([In] int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		int GetXDocCount();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ICscXDocument GetXDoc([In] int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetXDocName([In] int Index);
	}
}
