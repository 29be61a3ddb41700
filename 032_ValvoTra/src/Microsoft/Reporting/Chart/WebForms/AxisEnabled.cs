/*
 * Auto, True and False tri-state. Auto is zero, so defaults resolve to Auto.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum AxisEnabled
{
	Auto,
	True,
	False
}
