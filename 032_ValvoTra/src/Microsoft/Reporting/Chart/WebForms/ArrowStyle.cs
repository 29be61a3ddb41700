/*
 * Three styles numbered 0 to 2. The type carries an SRDescription attribute with a string key.
 */
namespace Microsoft.Reporting.Chart.WebForms;

[SRDescription("DescriptionAttributeArrowStyle_ArrowStyle")]
internal enum ArrowStyle
{
	Simple,
	DoubleArrow,
	Tailed
}
