/*
 * Flags where All (3) is Vertical (1) plus Horizontal (2), and None is 0.
 */
using System;

namespace Microsoft.Reporting.Chart.WebForms;

[Flags]
internal enum AreaAlignOrientations
{
	None = 0x0,
	Vertical = 0x1,
	Horizontal = 0x2,
	All = 0x3
}
