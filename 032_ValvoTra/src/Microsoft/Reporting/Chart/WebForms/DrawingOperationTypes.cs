/*
 * Two combinable flags, 1 and 2, so both operations can be requested together.
 */
using System;

namespace Microsoft.Reporting.Chart.WebForms;

[Flags]
internal enum DrawingOperationTypes
{
	DrawElement = 0x1,
	CalcElementPath = 0x2
}
