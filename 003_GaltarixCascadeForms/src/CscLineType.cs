/*
 * Line kinds numbered 0 to 3, where the default 0 is CscLTUnknown. These values key SetLineParams
 * and GetLineParams.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscLineType
	{
		CscLTUnknown,
		CscLTSolid,
		CscLTDotted,
		CscLTSlashed
	}
}
