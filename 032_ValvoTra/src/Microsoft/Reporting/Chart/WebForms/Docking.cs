/*
 * Four sides in clockwise order from Top, numbered 0 to 3.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum Docking
{
	Top,
	Right,
	Bottom,
	Left
}
