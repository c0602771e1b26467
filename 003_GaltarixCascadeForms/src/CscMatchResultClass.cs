/*
 * Wraps a creatable COM match-result object. It stores match regions, each made of a center, a
 * shift, a confidence and two blackness values. It also reports a global correction and projects
 * points through the match. Each call goes to the COM object through the runtime.
 */
namespace Galtarix.Cascade.Forms
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using Microsoft.Win32;

	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("03A66FE8-50E4-42F2-841A-FFAD8305900B")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class CscMatchResultClass : ICscMatchResult, CscMatchResult
	{
		/// <summary>
		/// x and y are in/out: the call reads the point and writes the projected point back into
		/// the same variables.
		/// </summary>
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void ProjectCoordinates([In] [Out] ref int x, [In] [Out] ref int y);
		/// <summary>
		/// GetMatchRegion returns, by ref and in the same order, the seven values that
		/// AddMatchRegion takes.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(7)]
		public extern virtual void AddMatchRegion(int CenterX, int CenterY, int ShiftX, int ShiftY, double Conf, double BlacknessRef, double BlacknessDoc);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(9)]
		public extern virtual void GetMatchRegion(int Index, ref int pCenterX, ref int pCenterY, ref int pShiftX, ref int pShiftY, ref double pConf, ref double pBlacknessRef, ref double pBlacknessDoc);
		/// <summary>
		/// All nine outputs are ref, including the availability flag, so C# callers must assign
		/// each one before the call.
		/// </summary>
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void GetGlobalCorrection(ref bool pAvailable, ref double pSkew, ref double pSkewVariance, ref double pStretchH, ref double pStretchV, ref double pHStretchVariance, ref double pVStretchVariance, ref int pShiftX, ref int pShiftY);
		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public extern virtual void SetUseLocalVectors(bool bUseLocalVectors, int ImageWidth, int ImageHeight);
	}
}
