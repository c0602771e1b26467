/*
 * Extraction field kinds numbered 0 to 3, where the default 0 is CscFieldTypeEmpty.
 */
namespace Galtarix.Cascade.Forms
{
	using Microsoft.Win32;

	public enum CscExtractionFieldType
	{
		CscFieldTypeEmpty,
		CscFieldTypeSimpleField,
		CscFieldTypeFieldGroup,
		CscFieldTypeTable
	}
}
