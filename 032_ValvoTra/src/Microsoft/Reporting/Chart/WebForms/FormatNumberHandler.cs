/*
 * Callback that turns a double, plus format and element context, into text.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal delegate string FormatNumberHandler(object sender, double value, string format, ChartValueTypes valueType, int elementId, ChartElementType elementType);
