/*
 * Image file formats. Unknown and Default both equal 0, so the two can't be told apart at run
 * time. TIFFUncompressed starts at 1 and the list runs up to DCX at 16.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscImageFileFormat
	{
		CscImgFileFormatUnknown,
		CscImgFileFormatDefault = 0,
		CscImgFileFormatTIFFUncompressed,
		CscImgFileFormatTIFFFaxG3,
		CscImgFileFormatTIFFFaxG4,
		CscImgFileFormatTIFFRLE,
		CscImgFileFormatTIFFLZW,
		CscImgFileFormatTIFFOJPG,
		CscImgFileFormatTIFFJPG,
		CscImgFileFormatTIFFPACKBITS,
		CscImgFileFormatBMP,
		CscImgFileFormatJPG,
		CscImgFileFormatPCX,
		CscImgFileFormatCALS,
		CscImgFileFormatPNG,
		CscImgFileFormatPDF,
		CscImgFileFormatGIF,
		CscImgFileFormatDCX
	}
}
