/*
 * Field kinds numbered 0 to 6, where the default 0 is CscFieldTypeUnknown.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscFieldType
	{
		CscFieldTypeUnknown,
		CscFieldTypeCheckBox,
		CscFieldTypeSimpleRect,
		CscFieldTypeOpenComb,
		CscFieldTypeCharBoxes,
		CscFieldTypeUnderline,
		CscFieldTypePattern
	}
}
