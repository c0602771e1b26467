/*
 * Declares the engine's line pattern info as a COM interface whose CscLineInfo lines are read by
 * index with GetLine and added with AddLine.
 */
namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	[ComImport]
	[TypeLibType(4288)]
	[Guid("66AE4E5B-1255-4A7C-81D2-BC5881911D69")]
	public interface ICscLinePatternInfo
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CscLineInfo GetLine(int Index);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		void AddLine([MarshalAs(UnmanagedType.Interface)] CscLineInfo pLineInfo);
	}
}
