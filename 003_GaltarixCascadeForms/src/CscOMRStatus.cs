/*
 * OMR states. Checked is 0, so a default value reads as Checked, not NotKnown.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscOMRStatus
	{
		Checked = 0,
		UnChecked = 1,
		Filled = 2,
		NotKnown = 3
	}
}
