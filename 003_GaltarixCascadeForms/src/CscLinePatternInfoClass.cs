/*
 * Wraps a creatable COM object that holds indexed CscLineInfo lines. GetLine reads a line by
 * index, and AddLine takes a line object that is passed as a COM interface pointer.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using Microsoft.Win32;

	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("5ED7881E-7BE5-499D-9288-D2877D4B185C")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class CscLinePatternInfoClass : ICscLinePatternInfo, CscLinePatternInfo
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(10)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual CscLineInfo GetLine(int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(11)]
		public extern virtual void AddLine([MarshalAs(UnmanagedType.Interface)] CscLineInfo pLineInfo);
	}
}
