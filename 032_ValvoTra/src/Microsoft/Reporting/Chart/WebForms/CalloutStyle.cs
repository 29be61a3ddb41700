/*
 * Seven styles numbered 0 to 6, marked with an SRDescription attribute holding a string key.
 */
namespace Microsoft.Reporting.Chart.WebForms;

[SRDescription("DescriptionAttributeCalloutStyle_CalloutStyle")]
internal enum CalloutStyle
{
	SimpleLine,
	Borderline,
	Cloud,
	Rectangle,
	RoundedRectangle,
	Ellipse,
	Perspective
}
