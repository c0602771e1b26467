/*
 * Color formats, each a distinct bit from 1 up to 0x20, so no member equals 0.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscImageColorFormat
	{
		CscImgColFormatBinary = 1,
		CscImgColFormatGray4 = 2,
		CscImgColFormatGray8 = 4,
		CscImgColFormatGray16 = 8,
		CscImgColFormatRGB24 = 0x10,
		CscImgColFormatYCBCR = 0x20
	}
}
