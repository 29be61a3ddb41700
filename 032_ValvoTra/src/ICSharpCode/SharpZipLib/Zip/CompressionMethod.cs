/*
 * Explicit numeric codes, so members keep their values whatever their order; Stored is 0.
 */
namespace ICSharpCode.SharpZipLib.Zip;

public enum CompressionMethod
{
	Stored = 0,
	Deflated = 8,
	Deflate64 = 9,
	BZip2 = 12,
	WinZipAES = 99
}
