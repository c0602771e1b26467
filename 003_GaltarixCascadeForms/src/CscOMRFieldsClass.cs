/*
 * Wraps a creatable COM collection of OMR fields, with Add for a CscOMRField interface and Remove
 * by index.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using Microsoft.Win32;

	[ClassInterface(ClassInterfaceType.None)]
	[Guid("4ABDA1FA-F2A1-4278-A34E-89CE81E637C6")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class CscOMRFieldsClass : ICscOMRFields, CscOMRFields
	{
		/// <summary>
		/// The new field is marshalled as a COM interface pointer, so a CscOMRFieldClass instance
		/// can be passed here.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Add([In] [MarshalAs(UnmanagedType.Interface)] CscOMRField pNewField);
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void Remove([In] int Index);
	}
}
