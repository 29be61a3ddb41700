/*
 * Six dash styles. NotSet is zero and Solid comes last at 5.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartDashStyle
{
	NotSet,
	Dash,
	DashDot,
	DashDotDot,
	Dot,
	Solid
}
