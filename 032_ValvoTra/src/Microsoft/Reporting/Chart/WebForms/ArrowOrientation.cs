/*
 * Four sides numbered 0 to 3, with Left as the zero default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ArrowOrientation
{
	Left,
	Right,
	Top,
	Bottom
}
