/*
 * Four line kinds with None at zero, the default value.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum BreakLineType
{
	None,
	Straight,
	Wave,
	Ragged
}
