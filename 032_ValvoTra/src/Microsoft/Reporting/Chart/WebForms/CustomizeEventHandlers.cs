/*
 * Declares three internal handler delegates. The first takes plain EventArgs, and the other two
 * take typed legend and map-area arguments.
 */
using System;

namespace Microsoft.Reporting.Chart.WebForms;

internal delegate void CustomizeEventHandler(object sender, EventArgs e);
internal delegate void CustomizeLegendEventHandler(object sender, CustomizeLegendEventArgs e);
internal delegate void CustomizeMapAreasEventHandler(object sender, CustomizeMapAreasEventArgs e);
