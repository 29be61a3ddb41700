/*
 * Four positions numbered 0 to 3, with Left as the zero default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum AxisPosition
{
	Left,
	Right,
	Top,
	Bottom
}
