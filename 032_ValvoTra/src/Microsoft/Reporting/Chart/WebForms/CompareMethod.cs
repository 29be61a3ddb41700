/*
 * Six comparison kinds numbered 0 to 5, starting with More at zero.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum CompareMethod
{
	More,
	Less,
	Equal,
	MoreOrEqual,
	LessOrEqual,
	NotEqual
}
