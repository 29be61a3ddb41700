/*
 * Encrypts and decrypts whole strings with TripleDES. Encrypt turns the UTF-8 bytes of the text
 * into a Base64 string. Decrypt reverses both steps. Both run the bytes through Transform, using
 * an encryptor or decryptor built from the shared key and IV fields.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace ValvoTra
{
	/// <summary>
	/// 3DES-Verschlüsselung der Whitelist-Datei, wie cla3desVerschlüsselung der Laufzeit (109):
	/// UTF-8-Text, Base64 in der Datei, mit Schlüssel und IV der Laufzeit (cWhiteList).
	/// </summary>
	internal static class cla3des
	{
		private static readonly byte[] key = { 0, 0, 0, 0, 0, 0, 0, 0 };
		private static readonly byte[] iv = { 0, 0, 0, 0, 0, 0, 0, 0 };

		public static string Encrypt(string text)
		{
			using (TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider())
				return Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(text), des.CreateEncryptor(key, iv)));
		}

		public static string Decrypt(string text)
		{
			using (TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider())
				return Encoding.UTF8.GetString(Transform(Convert.FromBase64String(text), des.CreateDecryptor(key, iv)));
		}

		private static byte[] Transform(byte[] input, ICryptoTransform t)
		{
			using (MemoryStream ms = new MemoryStream())
			{
				using (CryptoStream cs = new CryptoStream(ms, t, CryptoStreamMode.Write))
				{
					cs.Write(input, 0, input.Length);
					// FlushFinalBlock processes the last, padded block. Without it the output
					// would lack its final block.
					cs.FlushFinalBlock();
				}
				// The array is read after the CryptoStream is disposed; MemoryStream.ToArray still
				// works on a closed stream.
				return ms.ToArray();
			}
		}
	}
}
