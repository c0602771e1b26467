/*
 * Planar layouts numbered 1 and 2, so a default 0 matches neither member.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscPlanarConfig
	{
		CscPlanarConfigContig = 1,
		CscPlanarConfigSeparate = 2
	}
}
