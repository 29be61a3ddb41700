/*
 * Six calendar and clock units numbered 0 to 5, with Year first as the default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum DateRangeType
{
	Year,
	Month,
	DayOfWeek,
	DayOfMonth,
	Hour,
	Minute
}
