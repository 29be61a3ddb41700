/*
 * Two values. Primary is zero, so it is the default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum AxisType
{
	Primary,
	Secondary
}
