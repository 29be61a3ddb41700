/*
 * Six marker kinds numbered 0 to 5. FibonacciArcs is the zero default.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum FinancialMarkerType
{
	FibonacciArcs,
	TrendLine,
	FibonacciFans,
	FibonacciRetracements,
	SpeedResistanceLines,
	QuadrantLines
}
