/*
 * Two extension methods each wrap a CreateAndRegisterStream callback in a new delegate of the same
 * type that passes all six arguments through and returns the callback's result unchanged.
 */
using System.Text;


namespace Microsoft.Reporting.WinForms
{
    internal static class CreateAndRegisterStreamTypeConverter
    {
        internal static ReportingServices.Interfaces.CreateAndRegisterStream ToInnerType(this ReportingServices.Interfaces.CreateAndRegisterStream callback)
        {
            // A null callback is not checked, so the wrapper is still created and throws
            // NullReferenceException only when it is invoked.
            return delegate(
            string name,
            string extension,
            Encoding encoding,
            string mimeType,
            bool willSeek,
            ReportingServices.Interfaces.StreamOper operation)
            { return callback(name, extension, encoding, mimeType, willSeek, operation); };
        }

        internal static ReportingServices.Interfaces.CreateAndRegisterStream ToOuterType(this ReportingServices.Interfaces.CreateAndRegisterStream callback)
        {
            // The forwarding is identical to ToInnerType, so the result differs from the callback
            // only in being a new delegate instance.
            return delegate(
            string name,
            string extension,
            Encoding encoding,
            string mimeType,
            bool willSeek,
            ReportingServices.Interfaces.StreamOper operation)
            { return callback(name, extension, encoding, mimeType, willSeek, operation); };
        }
    }
}
