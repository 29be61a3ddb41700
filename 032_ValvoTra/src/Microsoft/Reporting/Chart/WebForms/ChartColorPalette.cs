/*
 * Sixteen palette names numbered 0 to 15. None is zero, so an unset palette is None.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartColorPalette
{
	None,
	Default,
	Grayscale,
	Excel,
	Light,
	Pastel,
	EarthTones,
	Semitransparent,
	Berry,
	Chocolate,
	Fire,
	SeaGreen,
	BrightPastel,
	Pacific,
	PacificLight,
	PacificSemiTransparent
}
