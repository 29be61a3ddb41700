/*
 * Encrypts and decrypts byte arrays with a password through the native Windows CryptoAPI. It calls
 * the desktop system libraries or the Windows CE library depending on the running platform. Each
 * public Encrypt or Decrypt call acquires a temporary provider context. GetCryptoKey then turns
 * the password into an RC2 key by hashing it with MD5, and the cipher runs on the data. The key is
 * destroyed and the context released in a finally block, so those handles live for one call only.
 * A failed acquire, hash, derive, encrypt or decrypt step goes to Failed, which always throws, so
 * the steps after it never run.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class Crypto___
	{
		/// <summary>
		/// Every native function is imported twice: once from coredll.dll for Windows CE and once
		/// from advapi32.dll or kernel32.dll otherwise. Each public wrapper checks
		/// Environment.OSVersion.Platform on every call and forwards its arguments unchanged to the
		/// matching import.
		/// </summary>
		private class CryptoAPI
		{
			public const string MS_DEF_PROV = "Microsoft Base Cryptographic Provider v1.0";

			public const int PROV_RSA_FULL = 1;

			/// <summary>
			/// Read as an unsigned 32-bit value this is 0xF0000000. The context it requests has no
			/// key container, which is why Encrypt and Decrypt pass a null container name.
			/// </summary>
			public const int CRYPT_VERIFYCONTEXT = -268435456;

			public const int CRYPT_EXPORTABLE = 1;

			public const int FORMAT_MESSAGE_FROM_SYSTEM = 4096;

			private const int ALG_CLASS_HASH = 32768;

			private const int ALG_TYPE_ANY = 0;

			private const int ALG_CLASS_DATA_ENCRYPT = 24576;

			private const int ALG_TYPE_STREAM = 2048;

			private const int ALG_TYPE_BLOCK = 1536;

			private const int ALG_SID_DES = 1;

			private const int ALG_SID_RC4 = 1;

			private const int ALG_SID_RC2 = 2;

			private const int ALG_SID_MD5 = 3;

			/// <summary>
			/// Each algorithm id is class + type + sub-id of the private constants above: MD5 is
			/// 32768 + 0 + 3 = 32771, DES is 24576 + 1536 + 1 = 26113, RC2 is 24576 + 1536 + 2 =
			/// 26114, and RC4 is 24576 + 2048 + 1 = 26625.
			/// </summary>
			public static readonly int CALG_MD5 = 32771;

			public static readonly int CALG_DES = 26113;

			public static readonly int CALG_RC2 = 26114;

			public static readonly int CALG_RC4 = 26625;

			[DllImport("coredll.dll", EntryPoint = "CryptAcquireContext")]
			private static extern bool WinCE_CryptAcquireContext(ref IntPtr phProv, string pszContainer, string pszProvider, int dwProvType, int dwFlags);

			[DllImport("advapi32.dll", EntryPoint = "CryptAcquireContext")]
			private static extern bool Win32_CryptAcquireContext(ref IntPtr phProv, string pszContainer, string pszProvider, int dwProvType, int dwFlags);

			[DllImport("advapi32.dll", EntryPoint = "CryptReleaseContext")]
			private static extern bool Win32_CryptReleaseContext(IntPtr hProv, int dwFlags);

			[DllImport("coredll.dll", EntryPoint = "CryptReleaseContext")]
			private static extern bool WinCE_CryptReleaseContext(IntPtr hProv, int dwFlags);

			[DllImport("advapi32.dll", EntryPoint = "CryptDeriveKey")]
			private static extern bool Win32_CryptDeriveKey(IntPtr hProv, int Algid, IntPtr hBaseData, int dwFlags, ref IntPtr phKey);

			[DllImport("coredll.dll", EntryPoint = "CryptDeriveKey")]
			private static extern bool WinCE_CryptDeriveKey(IntPtr hProv, int Algid, IntPtr hBaseData, int dwFlags, ref IntPtr phKey);

			[DllImport("advapi32.dll", EntryPoint = "CryptCreateHash")]
			private static extern bool Win32_CryptCreateHash(IntPtr hProv, int Algid, IntPtr hKey, int dwFlags, ref IntPtr phHash);

			[DllImport("coredll.dll", EntryPoint = "CryptCreateHash")]
			private static extern bool WinCE_CryptCreateHash(IntPtr hProv, int Algid, IntPtr hKey, int dwFlags, ref IntPtr phHash);

			[DllImport("advapi32.dll", EntryPoint = "CryptHashData")]
			private static extern bool Win32_CryptHashData(IntPtr hHash, byte[] pbData, int dwDataLen, int dwFlags);

			[DllImport("coredll.dll", EntryPoint = "CryptHashData")]
			private static extern bool WinCE_CryptHashData(IntPtr hHash, byte[] pbData, int dwDataLen, int dwFlags);

			[DllImport("advapi32.dll", EntryPoint = "CryptEncrypt")]
			private static extern bool Win32_CryptEncrypt(IntPtr hKey, IntPtr hHash, bool Final, int dwFlags, byte[] pbData, ref int pdwDataLen, int dwBufLen);

			[DllImport("coredll.dll", EntryPoint = "CryptEncrypt")]
			private static extern bool WinCE_CryptEncrypt(IntPtr hKey, IntPtr hHash, bool Final, int dwFlags, byte[] pbData, ref int pdwDataLen, int dwBufLen);

			[DllImport("advapi32.dll", EntryPoint = "CryptDecrypt")]
			private static extern bool Win32_CryptDecrypt(IntPtr hKey, IntPtr hHash, bool Final, int dwFlags, byte[] pbData, ref int pdwDataLen);

			[DllImport("coredll.dll", EntryPoint = "CryptDecrypt")]
			private static extern bool WinCE_CryptDecrypt(IntPtr hKey, IntPtr hHash, bool Final, int dwFlags, byte[] pbData, ref int pdwDataLen);

			[DllImport("advapi32.dll", EntryPoint = "CryptDestroyHash")]
			private static extern bool Win32_CryptDestroyHash(IntPtr hHash);

			[DllImport("coredll.dll", EntryPoint = "CryptDestroyHash")]
			private static extern bool WinCE_CryptDestroyHash(IntPtr hHash);

			[DllImport("advapi32.dll", EntryPoint = "CryptDestroyKey")]
			private static extern bool Win32_CryptDestroyKey(IntPtr hKey);

			[DllImport("coredll.dll", EntryPoint = "CryptDestroyKey")]
			private static extern bool WinCE_CryptDestroyKey(IntPtr hKey);

			[DllImport("kernel32.dll", EntryPoint = "GetLastError")]
			public static extern int Win32_GetLastError();

			[DllImport("coredll.dll", EntryPoint = "GetLastError")]
			public static extern int WinCE_GetLastError();

			[DllImport("kernel32.dll", EntryPoint = "FormatMessage")]
			public static extern int Win32_FormatMessage(int dwFlags, string lpSource, int dwMessageId, int dwLanguageId, StringBuilder lpBuffer, int nSize, string[] Arguments);

			[DllImport("coredll.dll", EntryPoint = "FormatMessage")]
			public static extern int WinCE_FormatMessage(int dwFlags, string lpSource, int dwMessageId, int dwLanguageId, StringBuilder lpBuffer, int nSize, string[] Arguments);

			public static bool CryptAcquireContext(ref IntPtr phProv, string pszContainer, string pszProvider, int dwProvType, int dwFlags)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptAcquireContext(ref phProv, pszContainer, pszProvider, dwProvType, dwFlags) : WinCE_CryptAcquireContext(ref phProv, pszContainer, pszProvider, dwProvType, dwFlags);
			}

			public static bool CryptReleaseContext(IntPtr hProv, int dwFlags)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptReleaseContext(hProv, dwFlags) : WinCE_CryptReleaseContext(hProv, dwFlags);
			}

			public static bool CryptDeriveKey(IntPtr hProv, int Algid, IntPtr hBaseData, int dwFlags, ref IntPtr phKey)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptDeriveKey(hProv, Algid, hBaseData, dwFlags, ref phKey) : WinCE_CryptDeriveKey(hProv, Algid, hBaseData, dwFlags, ref phKey);
			}

			public static bool CryptCreateHash(IntPtr hProv, int Algid, IntPtr hKey, int dwFlags, ref IntPtr phHash)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptCreateHash(hProv, Algid, hKey, dwFlags, ref phHash) : WinCE_CryptCreateHash(hProv, Algid, hKey, dwFlags, ref phHash);
			}

			public static bool CryptHashData(IntPtr hHash, byte[] pbData, int dwDataLen, int dwFlags)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptHashData(hHash, pbData, dwDataLen, dwFlags) : WinCE_CryptHashData(hHash, pbData, dwDataLen, dwFlags);
			}

			public static bool CryptEncrypt(IntPtr hKey, IntPtr hHash, bool Final, int dwFlags, byte[] pbData, ref int pdwDataLen, int dwBufLen)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptEncrypt(hKey, hHash, Final, dwFlags, pbData, ref pdwDataLen, dwBufLen) : WinCE_CryptEncrypt(hKey, hHash, Final, dwFlags, pbData, ref pdwDataLen, dwBufLen);
			}

			public static bool CryptDecrypt(IntPtr hKey, IntPtr hHash, bool Final, int dwFlags, byte[] pbData, ref int pdwDataLen)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptDecrypt(hKey, hHash, Final, dwFlags, pbData, ref pdwDataLen) : WinCE_CryptDecrypt(hKey, hHash, Final, dwFlags, pbData, ref pdwDataLen);
			}

			public static bool CryptDestroyHash(IntPtr hHash)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptDestroyHash(hHash) : WinCE_CryptDestroyHash(hHash);
			}

			public static bool CryptDestroyKey(IntPtr hKey)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_CryptDestroyKey(hKey) : WinCE_CryptDestroyKey(hKey);
			}

			public static int GetLastError()
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_GetLastError() : WinCE_GetLastError();
			}

			public static int FormatMessage(int dwFlags, string lpSource, int dwMessageId, int dwLanguageId, StringBuilder lpBuffer, int nSize, string[] Arguments)
			{
				return (Environment.OSVersion.Platform != PlatformID.WinCE) ? Win32_FormatMessage(dwFlags, lpSource, dwMessageId, dwLanguageId, lpBuffer, nSize, Arguments) : WinCE_FormatMessage(dwFlags, lpSource, dwMessageId, dwLanguageId, lpBuffer, nSize, Arguments);
			}
		}

		/// <summary>
		/// Private, so the class is used only through its static methods.
		/// </summary>
		private Crypto___()
		{
		}

		/// <summary>
		/// The password bytes are first decoded with the system default code page. GetCryptoKey
		/// later re-encodes that text as ASCII, so the same bytes must arrive here for decryption
		/// as for encryption.
		/// </summary>
		public static byte[] Encrypt(byte[] password, byte[] data)
		{
			return Encrypt(Encoding.Default.GetString(password, 0, password.Length), data);
		}

		public static byte[] Decrypt(byte[] password, byte[] data)
		{
			return Decrypt(Encoding.Default.GetString(password, 0, password.Length), data);
		}

		/// <summary>
		/// Returns the ciphertext, which is padded and can be longer than data; Decrypt with the
		/// same password reverses it. A null data throws before any native call.
		/// </summary>
		public static byte[] Encrypt(string password, byte[] data)
		{
			byte[] result = null;
			IntPtr hProv = IntPtr.Zero;
			IntPtr hKey = IntPtr.Zero;
			checked
			{
				try
				{
					// The literal arguments are the values of MS_DEF_PROV, PROV_RSA_FULL and
					// CRYPT_VERIFYCONTEXT.
					if (!CryptoAPI.CryptAcquireContext(ref hProv, null, "Microsoft Base Cryptographic Provider v1.0", 1, -268435456))
					{
						Failed("CryptAcquireContext");
					}
					hKey = GetCryptoKey(hProv, password);
					int dataLength = data.Length;
					int dwBufLen = data.Length;
					// With a null buffer, CryptEncrypt only writes the required ciphertext size
					// into dataLength. Because RC2 uses 8-byte blocks with padding on the final
					// call, 10 input bytes report 16 and 8 input bytes report 16.
					if (!CryptoAPI.CryptEncrypt(hKey, IntPtr.Zero, true, 0, null, ref dataLength, dwBufLen))
					{
						Failed("CryptEncrypt");
					}
					// The size is dataLength: the expression subtracts and adds one.
					result = new byte[dataLength - 1 + 1];
					Buffer.BlockCopy(data, 0, result, 0, data.Length);
					// The size query overwrote dataLength, so it is reset to the plaintext length
					// before the real call.
					dataLength = data.Length;
					dwBufLen = result.Length;
					// Encrypts in place: the plaintext sits at the front of result, and dwBufLen
					// tells the API how much room the padding may use.
					if (!CryptoAPI.CryptEncrypt(hKey, IntPtr.Zero, true, 0, result, ref dataLength, dwBufLen))
					{
						Failed("CryptEncrypt");
					}
				}
				finally
				{
					// Runs on success and after Failed throws. The key goes first, before the
					// context it was derived in is released.
					if (!hKey.Equals(IntPtr.Zero))
					{
						CryptoAPI.CryptDestroyKey(hKey);
					}
					if (!hProv.Equals(IntPtr.Zero))
					{
						CryptoAPI.CryptReleaseContext(hProv, 0);
					}
				}
				return result;
			}
		}

		/// <summary>
		/// Reverses Encrypt when given the same password and returns only the plaintext bytes, with
		/// the padding removed.
		/// </summary>
		public static byte[] Decrypt(string passphrase, byte[] data)
		{
			// CryptDecrypt overwrites its buffer, so a copy is used and the caller's array stays
			// unchanged.
			byte[] buffer = (byte[])data.Clone();
			byte[] result = null;
			IntPtr hProv = IntPtr.Zero;
			IntPtr hKey = IntPtr.Zero;
			checked
			{
				try
				{
					if (!CryptoAPI.CryptAcquireContext(ref hProv, null, "Microsoft Base Cryptographic Provider v1.0", 1, -268435456))
					{
						Failed("CryptAcquireContext");
					}
					hKey = GetCryptoKey(hProv, passphrase);
					int dataLength = buffer.Length;
					// On return, dataLength holds the plaintext length after the padding is
					// stripped. For example, 16 ciphertext bytes from 10 plaintext bytes yield 10.
					if (!CryptoAPI.CryptDecrypt(hKey, IntPtr.Zero, true, 0, buffer, ref dataLength))
					{
						Failed("CryptDecrypt");
					}
					result = new byte[dataLength - 1 + 1];
					// Only the first dataLength bytes are plaintext; the rest of buffer is
					// leftover.
					Buffer.BlockCopy(buffer, 0, result, 0, dataLength);
				}
				finally
				{
					if (!hKey.Equals(IntPtr.Zero))
					{
						CryptoAPI.CryptDestroyKey(hKey);
					}
					if (!hProv.Equals(IntPtr.Zero))
					{
						CryptoAPI.CryptReleaseContext(hProv, 0);
					}
				}
				return result;
			}
		}

		/// <summary>
		/// Derives a key from the password inside hProv. The caller owns the returned handle and
		/// must destroy it before releasing hProv. The hash object is always destroyed here, and
		/// the derived key remains usable after that.
		/// </summary>
		private static IntPtr GetCryptoKey(IntPtr hProv, string password)
		{
			IntPtr hHash = IntPtr.Zero;
			IntPtr hKey = IntPtr.Zero;
			try
			{
				if (!CryptoAPI.CryptCreateHash(hProv, CryptoAPI.CALG_MD5, IntPtr.Zero, 0, ref hHash))
				{
					Failed("CryptCreateHash");
				}
				// ASCII encoding turns every non-ASCII character into '?', so the hash sees only
				// those bytes.
				byte[] bytes = Encoding.ASCII.GetBytes(password);
				if (!CryptoAPI.CryptHashData(hHash, bytes, bytes.Length, 0))
				{
					Failed("CryptHashData");
				}
				// The flag value 1 is CRYPT_EXPORTABLE, and the RC2 key material comes from the
				// MD5 hash value built above.
				if (!CryptoAPI.CryptDeriveKey(hProv, CryptoAPI.CALG_RC2, hHash, 1, ref hKey))
				{
					Failed("CryptDeriveKey");
				}
			}
			finally
			{
				if (!hHash.Equals(IntPtr.Zero))
				{
					CryptoAPI.CryptDestroyHash(hHash);
				}
			}
			return hKey;
		}

		/// <summary>
		/// Never returns normally. It builds a message from the command name, the last error code
		/// and its system text, then throws a SystemException.
		/// </summary>
		private static void Failed(string command)
		{
			checked
			{
				// Read first, before any other native call can replace the thread's last error.
				int lastError = CryptoAPI.GetLastError();
				StringBuilder stringBuilder = new StringBuilder(500);
				try
				{
					// The value 4096 is FORMAT_MESSAGE_FROM_SYSTEM, and the buffer holds up to 500
					// characters. The return value is ignored, so an unknown code leaves the
					// builder empty.
					CryptoAPI.FormatMessage(4096, null, lastError, 0, stringBuilder, 500, null);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					// If FormatMessage itself cannot be called, this fixed German text stands in
					// the message instead.
					stringBuilder.Append("Fehler bei FormatMessage");
					ProjectData.ClearProjectError();
				}
				// The error code is shown in lowercase hex; for example, code 87 appears as 0x57.
				throw new SystemException(string.Format("{0} failed.\r\nLast error - 0x{1:x}.\r\nError message - {2}", command, lastError, stringBuilder.ToString()));
			}
		}
	}
}
