/*
 * Fourteen aggregation choices numbered 0 to 13. None is zero, the default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum GroupingFunction
{
	None,
	Min,
	Max,
	Ave,
	Sum,
	First,
	Last,
	Center,
	HiLoOpCl,
	HiLo,
	Count,
	DistinctCount,
	Variance,
	Deviation
}
