/*
 * Line pattern kinds, each a single bit, so they can be OR-ed: 0x04|0x20 gives 0x24. CscPTAll is
 * -1, which sets every bit.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscLinePatternType
	{
		CscPTNone = 0,
		CscPTSingleHorzLine = 1,
		CscPTSingleVertLine = 2,
		CscPTCornerUpperLeft = 4,
		CscPTCornerLowerLeft = 8,
		CscPTCornerUpperRight = 0x10,
		CscPTCornerLowerRight = 0x20,
		CscPTCross = 0x40,
		CscPTTLeft = 0x80,
		CscPTTUpper = 0x100,
		CscPTTLower = 0x200,
		CscPTTRight = 0x400,
		CscPTAll = -1
	}
}
