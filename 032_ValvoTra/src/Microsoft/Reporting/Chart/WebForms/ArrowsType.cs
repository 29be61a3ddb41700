/*
 * Four values with None at zero, so an unset value means None.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ArrowsType
{
	None,
	Triangle,
	SharpTriangle,
	Lines
}
