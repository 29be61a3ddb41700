/*
 * Three deflate strategies numbered 0 to 2. Default is the zero value.
 */
namespace ICSharpCode.SharpZipLib.Zip.Compression;

public enum DeflateStrategy
{
	Default,
	Filtered,
	HuffmanOnly
}
