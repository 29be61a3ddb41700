/*
 * Values are explicit rather than positional: Tile is 0, Scaled 4 and Unscaled 100.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartImageWrapMode
{
	Scaled = 4,
	Tile = 0,
	TileFlipX = 1,
	TileFlipXY = 3,
	TileFlipY = 2,
	Unscaled = 100
}
