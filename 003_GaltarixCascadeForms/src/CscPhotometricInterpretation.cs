/*
 * Pixel interpretation codes that follow TIFF photometric numbering, with YCbCr jumping to 6.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscPhotometricInterpretation
	{
		CscPhotometricMinIsWhite,
		CscPhotometricMinIsBlack,
		CscPhotometricRGB,
		CscPhotometricPALETTE,
		CscPhotometricYCBCR = 6
	}
}
