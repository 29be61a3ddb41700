/*
 * Four types with Bmp at 0. Their numbering differs from ChartImageFormat's.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartImageType
{
	Bmp,
	Jpeg,
	Png,
	Emf
}
