/*
 * Flags 1, 2 and 4. No member is zero, so an empty combination has no name.
 */
using System;

namespace Microsoft.Reporting.Chart.WebForms;

[Flags]
internal enum COPCoordinates
{
	X = 0x1,
	Y = 0x2,
	Z = 0x4
}
