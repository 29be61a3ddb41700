/*
 * Four label styles numbered 0 to 3. Auto is the default zero.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum CircularAxisLabelsStyle
{
	Auto,
	Circular,
	Horizontal,
	Radial
}
