/*
 * Parameterless callback returning a Stream, so callers can defer creating the stream.
 */
using System.IO;

namespace Microsoft.Reporting;

internal delegate Stream CreateStreamDelegate();
