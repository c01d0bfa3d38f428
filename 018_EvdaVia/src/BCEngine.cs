/*
 * Wraps a BouncyCastle block cipher to turn text into Base64 ciphertext and Base64 back into text.
 * Encrypt and Decrypt both go through BouncyCastleCrypto, which builds a new padded buffered
 * cipher from the stored block cipher and optional padding. It encodes the key string with the
 * same encoding used for the text and processes the whole input in one DoFinal call. SetPadding
 * must run before Encrypt or Decrypt for its padding to apply.
 */
using System;
using System.Text;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Engines;
using Org.BouncyCastle.Crypto.Modes;
using Org.BouncyCastle.Crypto.Paddings;
using Org.BouncyCastle.Crypto.Parameters;

namespace EvdaVia
{
    public class BCEngine
    {
        private readonly Encoding _encoding;
        private readonly IBlockCipher _blockCipher;
        /// <summary>
        /// Rebuilt on every BouncyCastleCrypto call, so it only reflects the most recent operation.
        /// </summary>
        private PaddedBufferedBlockCipher _cipher = null;
        private IBlockCipherPadding _padding=null;

        public BCEngine(IBlockCipher blockCipher, Encoding encoding)
        {
            _blockCipher = blockCipher;
            _encoding = encoding;
        }

        public void SetPadding(IBlockCipherPadding padding)
        {
            // A null argument is ignored and the previously set padding stays in place.
            if (padding != null)
                _padding = padding;
        }

        public string Encrypt(string plain, string key)
        {
            return Convert.ToBase64String(BouncyCastleCrypto(true, _encoding.GetBytes(plain), key));
        }

        public string Decrypt(string cipher, string key)
        {
            byte[] cipherBytes = Convert.FromBase64String(cipher);
            var bytes = BouncyCastleCrypto(false, cipherBytes, key);
            return _encoding.GetString(bytes, 0, bytes.Length);
        }

        private byte[] BouncyCastleCrypto(bool forEncrypt, byte[] input, string key)
        {
            try
            {
                // With no padding set, the single-argument constructor uses the library's default
                // padding.
                _cipher = _padding == null ? new PaddedBufferedBlockCipher(_blockCipher) : new PaddedBufferedBlockCipher(_blockCipher, _padding);

                // The key's byte length must be one the block cipher accepts; with UTF-16 text
                // encoding a 16-character key gives 32 bytes.
                byte[] keyByte = _encoding.GetBytes(key);

                _cipher.Init(forEncrypt, new KeyParameter(keyByte));
                return _cipher.DoFinal(input);
            }
            catch (CryptoException cryptoException)
            {
                // Only the message is carried over, so the new exception has its own stack trace.
                throw new CryptoException(cryptoException.Message);
            }
        }
    }
}
