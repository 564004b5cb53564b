/*
 * Symmetric byte-array cipher: the constructor fixes a 32-byte key, and each Encrypt output is the
 * exact input Decrypt expects, so both sides must share the same key string.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Tools
{
    /// <summary>
    /// The package format's cipher: AES-256-CBC, key = SHA-256 of the key string, a random IV
    /// written before the cipher text. Decrypting with another key fails (padding or data error).
    /// </summary>
    public class VZAes
    {
        private readonly byte[] key;

        public VZAes(string key)
        {
            // SHA-256 yields 32 bytes for any key string, giving AES a 256-bit key.
            using (var sha = SHA256.Create())
                this.key = sha.ComputeHash(Encoding.UTF8.GetBytes(key));
        }

        public byte[] EncryptBytesToBytes_Aes(byte[] plain)
        {
            using (var aes = Aes.Create())
            {
                aes.Key = key;
                // A fresh IV per call makes equal plaintexts encrypt differently.
                aes.GenerateIV();
                using (var ms = new MemoryStream())
                {
                    ms.Write(aes.IV, 0, aes.IV.Length);
                    // Disposing the CryptoStream flushes the final padded block before ToArray
                    // reads the buffer.
                    using (var cs = new CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write))
                        cs.Write(plain, 0, plain.Length);
                    return ms.ToArray();
                }
            }
        }

        public byte[] DecryptBytesFromBytes_Aes(byte[] cipher)
        {
            using (var aes = Aes.Create())
            {
                // AES blocks are 128 bits, so the IV prefix is 16 bytes.
                var iv = new byte[aes.BlockSize / 8];
                if (cipher.Length < iv.Length)
                    throw new CryptographicException("data too short");
                Array.Copy(cipher, iv, iv.Length);
                aes.Key = key;
                aes.IV = iv;
                using (var dec = aes.CreateDecryptor())
                    return dec.TransformFinalBlock(cipher, iv.Length, cipher.Length - iv.Length);
            }
        }
    }
}
