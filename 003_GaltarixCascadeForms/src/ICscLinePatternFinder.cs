/*
 * Declares the engine's line pattern finder as a COM interface. Find searches one image region for
 * a pattern type, and GetLinePattern reads the results by index.
 */
namespace Galtarix.Cascade.Forms
{
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

	[ComImport]
	[TypeLibType(4288)]
	[Guid("76604131-3956-4816-83C5-1F40960E5BEC")]
	public interface ICscLinePatternFinder
	{
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Clear();
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Find(CscLinePatternType Type, [MarshalAs(UnmanagedType.Interface)] ICscImage pImage, int Left, int Top, int Width, int Height);
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		CscLinePatternInfo GetLinePattern(int Index);
		/// <summary>
		/// The two line infos go in, and the engine writes pX and pY back through out parameters.
		/// </summary>
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void IntersectLines([In] [MarshalAs(UnmanagedType.Interface)] CscLineInfo pHorLineInfo, [In] [MarshalAs(UnmanagedType.Interface)] CscLineInfo pVerLineInfo, [Out] out int pX, [Out] out int pY);
	}
}
