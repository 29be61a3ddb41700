/*
 * Twelve value types numbered 0 to 11. Auto is zero, the default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum ChartValueTypes
{
	Auto,
	Double,
	Single,
	Int,
	Long,
	UInt,
	ULong,
	String,
	DateTime,
	Date,
	Time,
	DateTimeOffset
}
