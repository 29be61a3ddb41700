/*
 * Six output formats numbered 0 to 5. Jpeg is 0 here but 1 in ChartImageType.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartImageFormat
{
	Jpeg,
	Png,
	Bmp,
	Emf,
	EmfPlus,
	EmfDual
}
