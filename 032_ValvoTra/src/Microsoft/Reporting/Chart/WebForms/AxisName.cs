/*
 * Four axis names numbered 0 to 3: X, Y, X2, Y2.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum AxisName
{
	X,
	Y,
	X2,
	Y2
}
