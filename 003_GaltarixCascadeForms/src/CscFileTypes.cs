/*
 * File type codes numbered 0 to 2, where the default 0 is CscMSWord.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscFileTypes
	{
		CscMSWord,
		CscAscii,
		CscTiff
	}
}
