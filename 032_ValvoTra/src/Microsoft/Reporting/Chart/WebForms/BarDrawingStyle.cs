/*
 * Five bar styles numbered 0 to 4. Default is the zero value.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum BarDrawingStyle
{
	Default,
	Cylinder,
	Emboss,
	LightToDark,
	Wedge
}
