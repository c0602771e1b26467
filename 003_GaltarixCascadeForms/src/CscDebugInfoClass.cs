/*
 * Wraps a creatable COM debug-info object that reports images and XDocuments by index. For each
 * kind it offers a count method plus getters for the object and its name. The extern methods have
 * no managed body: the runtime forwards each call through the interfaces to the COM object that
 * the Guid names. A caller can read a count and then pass indexes to the matching getters, and the
 * COM side decides which indexes are valid.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("DB9EE877-3060-4C8F-9A8C-2F794BBF1867")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class CscDebugInfoClass : ICscDebugInfo, CscDebugInfo
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1)]
		public extern virtual int GetImageCount();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual ICscImage GetImage([In] int Index);
		/// <summary>
		/// Names come back as BSTRs, which are marshalled into managed strings.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetImageName([In] int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(4)]
		public extern virtual int GetXDocCount();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual ICscXDocument GetXDoc([In] int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(6)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXDocName([In] int Index);
	}
}
