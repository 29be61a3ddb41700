/*
 * Two-state switch where On is the zero, default value.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum AntiAlias
{
	On,
	Off
}
