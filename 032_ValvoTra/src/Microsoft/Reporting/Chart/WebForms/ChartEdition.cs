/*
 * Two editions. Professional is zero, so it is the default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartEdition
{
	Professional,
	Enterprise
}
