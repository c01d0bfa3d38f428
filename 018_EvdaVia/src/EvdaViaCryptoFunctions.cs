/*
 * Provides static helpers that encrypt and decrypt strings with AES under a key held in a static
 * field, and that hash strings into lowercase hex or Base64. EncryptData and DecryptData each
 * build a new BCEngine with PKCS7 padding and UTF-16 text encoding, so output from one is input
 * for the other. The hash wrappers each pick a BouncyCastle digest and hand it to HashString,
 * which feeds the string's bytes through the digest and formats the result.
 */
using System;
using System.Text;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Digests;
using Org.BouncyCastle.Crypto.Engines;
using Org.BouncyCastle.Crypto.Paddings;

namespace EvdaVia
{
	public class EvdaViaCryptoFunctions
	{
		public enum HashReturnType
		{
			Hex = 1,
			Base64 = 2
		}
		/// <summary>
		/// DecryptData can only recover text encrypted under this same key string.
		/// </summary>
		private static string strEncryptionKey = "<ENCRYPTION-KEY>";
		
		public static bool IsDeveloper = false;

		public static string EncryptData(string strData)
		{
			BCEngine BCEng = new BCEngine(new AesEngine(), Encoding.Unicode);
			BCEng.SetPadding(new Pkcs7Padding());
			return BCEng.Encrypt(strData, strEncryptionKey);

		}
		public static string DecryptData(string strData)
		{
			BCEngine BCEng = new BCEngine(new AesEngine(), Encoding.Unicode);
			BCEng.SetPadding(new Pkcs7Padding());
			return BCEng.Decrypt(strData, strEncryptionKey);
		}


		/// <summary>
		/// receives a string and hashes the string based on the passed in IDigest
		/// </summary>
		/// <returns>The string.</returns>
		/// <param name="strData">String data.</param>
		/// <param name="hashDigest">Hash digest.</param>
		/// <param name="returnType">Return type.</param>
		public static string HashString(string strData, IDigest hashDigest, EvdaViaCryptoFunctions.HashReturnType returnType = EvdaViaCryptoFunctions.HashReturnType.Hex)
		{
			string strReturn = "";

			// GetASCIIBytes writes through a StreamWriter, so these are UTF-8 bytes and a
			// character such as "é" is hashed as two bytes.
			byte[] bytes = strData.GetASCIIBytes();
			byte[] digested = new byte[hashDigest.GetDigestSize()];
			// If BlockUpdate throws, the exception is swallowed and the finally block still
			// finalizes the digest over whatever was absorbed.
			try
			{
				hashDigest.BlockUpdate(bytes, 0, bytes.Length);
			}
			catch (Exception)
			{ }
			finally
			{
				hashDigest.DoFinal(digested, 0);
				// For Hex, BitConverter gives dash-separated pairs such as "AB-CD"; removing the
				// dashes and lowercasing turns a 16-byte MD5 into a 32-character string.
				if (returnType == EvdaViaCryptoFunctions.HashReturnType.Base64)
					strReturn = Convert.ToBase64String(digested);
				else
                    strReturn = BitConverter.ToString(digested).Replace("-", "").ToLowerInvariant();
			}
			return strReturn;
		}
		public static string MD5String(string strData, EvdaViaCryptoFunctions.HashReturnType returnType = EvdaViaCryptoFunctions.HashReturnType.Hex)
		{
			// Each wrapper creates a new digest per call, so no digest state carries between
			// hashes.
			return HashString(strData, new MD5Digest(), returnType);
		}
		public static string SHA1String(string strData, EvdaViaCryptoFunctions.HashReturnType returnType = EvdaViaCryptoFunctions.HashReturnType.Hex)
		{
			return HashString(strData, new Sha1Digest(), returnType);
		}
		public static string SHA256String(string strData, EvdaViaCryptoFunctions.HashReturnType returnType = EvdaViaCryptoFunctions.HashReturnType.Hex)
		{
			return HashString(strData, new Sha256Digest(), returnType);
		}
		public static string SHA384String(string strData, EvdaViaCryptoFunctions.HashReturnType returnType = EvdaViaCryptoFunctions.HashReturnType.Hex)
		{
			return HashString(strData, new Sha384Digest(), returnType);
		}
		public static string SHA512String(string strData, EvdaViaCryptoFunctions.HashReturnType returnType = EvdaViaCryptoFunctions.HashReturnType.Hex)
		{
			return HashString(strData, new Sha512Digest(), returnType);
		}
	}
}
