/*
 * Four origins numbered 0 to 3. Unknown is zero, so unset values read as Unknown.
 */
namespace Microsoft.Reporting;

internal enum DefinitionSource
{
	Unknown,
	File,
	EmbeddedResource,
	Direct
}
