/*
 * Encrypts and decrypts text or bytes with a password, using 256-bit Rijndael with a 128-bit
 * block. GETP turns a password into a 32-character hex string whose ASCII bytes form the key. The
 * constructor builds the fixed 16-byte IV once from GETP and Get16Bytes, so every call on one
 * instance uses the same IV. The string Encrypt and Decrypt wrap bEncrypt and bDecrypt in Base64
 * and UTF-8 and leave their output in EncryptedString and DecryptedString.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class cCrypt
	{
		private string EncryptedString_;

		private string DecryptedString_;

		private string SK;

		private string SU;

		private string SA;

		private byte[] GU;

		public string EncryptedString => EncryptedString_;

		public string DecryptedString => DecryptedString_;

		public cCrypt()
		{
			// GETP reads SK and SA, so both must be set before it runs below.
			SK = "KEY_PLACEHOLDER_KEY_PLACEHOLDER_";
			SU = "IV_PLACEHOLDER__";
			SA = "SALT_PLACEHOLDERSALT_PLACEHOLDER";
			byte[] sourceBytes = Encoding.ASCII.GetBytes(GETP(SU, 47));
			// GETP returns 32 characters, so this takes ASCII bytes 5 through 20 as the IV.
			GU = Get16Bytes(ref sourceBytes, 5);
		}

		public string GetRandomString()
		{
			string name = "";
			checked
			{
				// GetTempFileName also creates an empty file on disk. Every '.' in its full path
				// is removed, so "tmpA1.tmp" becomes "tmpA1tmp".
				name = Path.GetTempFileName();
				name = name.Replace(".", "");
				return name;
			}
		}

		/// <summary>
		/// Any exception inside, for example from the indexing in the loop, makes the method return
		/// "0" instead of a hash.
		/// </summary>
		public string GETP(string pass, int Iteration)
		{
			checked
			{
				try
				{
					MD5CryptoServiceProvider mD5CryptoServiceProvider = new MD5CryptoServiceProvider();
					byte[] passBytes = Encoding.ASCII.GetBytes(pass);
					byte[] saltBytes = Encoding.ASCII.GetBytes(SA);
					byte[] keyBytes = Encoding.ASCII.GetBytes(SK);
					int passIndex = 0;
					for (int i = 1; i <= Iteration; i++)
					{
						int lastIndex = SK.Length - 1;
						for (int j = 0; j <= lastIndex; j++)
						{
							saltBytes[j] ^= passBytes[passIndex];
							passIndex++;
							if (passIndex == passBytes.Length)
							{
								passIndex = 0;
							}
							saltBytes[j] ^= keyBytes[j];
						}
					}
					// MD5 yields 16 bytes. Each one is written as two uppercase hex digits with no
					// separator, for example 0x3F as "3F", giving 32 characters.
					byte[] hash = mD5CryptoServiceProvider.ComputeHash(passBytes);
					int capacity = unchecked(hash.Length * 2 + hash.Length / 8);
					StringBuilder stringBuilder = new StringBuilder(capacity);
					int lastHashIndex = unchecked(hash.Length - 1);
					for (int k = 0; k <= lastHashIndex; k++)
					{
						stringBuilder.Append(BitConverter.ToString(hash, k, 1));
					}
					return stringBuilder.ToString().TrimEnd(' ');
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					string result = "0";
					ProjectData.ClearProjectError();
					return result;
				}
			}
		}

		/// <summary>
		/// Copies 16 bytes starting at Offset. Where the source runs out, the last copied byte is
		/// repeated, or 0 if nothing was copied. For example, a 10-byte source with offset 5 gives
		/// bytes 5 to 9 and then byte 9 eleven more times.
		/// </summary>
		private byte[] Get16Bytes(ref byte[] SourceBytes, int Offset)
		{
			byte[] result = new byte[16];
			checked
			{
				int index = 0;
				byte current = 0;
				do
				{
					if (Offset + index < SourceBytes.Length)
					{
						current = SourceBytes[Offset + index];
					}
					result[index] = current;
					index++;
				}
				while (index <= 15);
				return result;
			}
		}

		public byte[] bEncrypt(ref byte[] Data, string Pd)
		{
			RijndaelManaged rijndaelManaged = new RijndaelManaged();
			rijndaelManaged.KeySize = 256;
			rijndaelManaged.BlockSize = 128;
			// The 32 hex characters become 32 ASCII bytes, which matches the 256-bit key size set
			// above.
			rijndaelManaged.Key = Encoding.ASCII.GetBytes(GETP(Pd, 99));
			rijndaelManaged.IV = GU;
			MemoryStream memoryStream = new MemoryStream();
			CryptoStream cryptoStream = new CryptoStream(memoryStream, rijndaelManaged.CreateEncryptor(), CryptoStreamMode.Write);
			cryptoStream.Write(Data, 0, Data.Length);
			// Writes the final padded block; without this the last partial block would be missing
			// from the output.
			cryptoStream.FlushFinalBlock();
			cryptoStream.Close();
			byte[] result = memoryStream.ToArray();
			memoryStream.Close();
			rijndaelManaged.Clear();
			return result;
		}

		/// <summary>
		/// Returns null instead of throwing when decryption fails, for example with a wrong
		/// password whose padding check fails.
		/// </summary>
		public byte[] bDecrypt(ref byte[] Data, string Pd)
		{
			RijndaelManaged rijndaelManaged = new RijndaelManaged();
			rijndaelManaged.KeySize = 256;
			rijndaelManaged.BlockSize = 128;
			rijndaelManaged.Key = Encoding.ASCII.GetBytes(GETP(Pd, 99));
			rijndaelManaged.IV = GU;
			MemoryStream memoryStream = new MemoryStream();
			CryptoStream cryptoStream = new CryptoStream(memoryStream, rijndaelManaged.CreateDecryptor(), CryptoStreamMode.Write);
			byte[] result;
			try
			{
				cryptoStream.Write(Data, 0, Data.Length);
				cryptoStream.FlushFinalBlock();
				cryptoStream.Close();
				byte[] plainBytes = memoryStream.ToArray();
				memoryStream.Close();
				rijndaelManaged.Clear();
				result = plainBytes;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = null;
				ProjectData.ClearProjectError();
			}
			return result;
		}

		public void Encrypt(string DecryptedString, string Pd)
		{
			byte[] plainBytes = Encoding.UTF8.GetBytes(DecryptedString);
			byte[] data = bEncrypt(ref plainBytes, Pd);
			checked
			{
				// On failure, the German error text is stored as if it were the encrypted result.
				if (data != null && data.Length > 0)
				{
					EncryptedString_ = Convert.ToBase64String(data, 0, data.Length);
				}
				else
				{
					EncryptedString_ = "Ungültiges Passwort!";
				}
			}
		}

		public void Decrypt(string EncryptedString, string Pd)
		{
			// Invalid Base64 throws here, because only bDecrypt's errors are caught.
			byte[] cipherBytes = Convert.FromBase64String(EncryptedString);
			byte[] data = bDecrypt(ref cipherBytes, Pd);
			checked
			{
				// A decryption that yields zero bytes is reported with the same text as a failure.
				if (data != null && data.Length > 0)
				{
					DecryptedString_ = Encoding.UTF8.GetString(data, 0, data.Length);
				}
				else
				{
					DecryptedString_ = "Ungültiges Passwort!";
				}
			}
		}

		public byte[] StringToByteArray(ref string str)
		{
			return Convert.FromBase64String(str);
		}

		public string ByteArrayToString(ref byte[] Barr)
		{
			return Convert.ToBase64String(Barr);
		}

		public byte[] TextStringToByteArray(ref string str)
		{
			Encoding @default = Encoding.Default;
			return @default.GetBytes(str);
		}

		/// <summary>
		/// Both optional arguments must be -1 to decode the whole array; otherwise both are used as
		/// given. A null array gives an empty string.
		/// </summary>
		public string ByteArrayToTextString(ref byte[] Barr, int Offset = -1, int Length = -1)
		{
			if (Barr != null)
			{
				Encoding @default = Encoding.Default;
				if (Offset == -1 && Length == -1)
				{
					return @default.GetString(Barr, 0, Barr.Length);
				}
				return @default.GetString(Barr, Offset, Length);
			}
			return "";
		}
	}
}
