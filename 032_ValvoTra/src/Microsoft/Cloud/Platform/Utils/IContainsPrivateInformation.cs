/*
 * Internal contract for three string renderings: private, internal and original.
 */
namespace Microsoft.Cloud.Platform.Utils;

internal interface IContainsPrivateInformation
{
	string ToPrivateString();

	string ToInternalString();

	string ToOriginalString();
}
