/*
 * Three-state value where Auto, at zero, is the default rather than True.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum AutoBool
{
	Auto,
	True,
	False
}
