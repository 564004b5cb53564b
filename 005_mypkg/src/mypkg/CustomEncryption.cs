/*
 * Provides one shared encryption object. The Lazy field builds the single instance on first access
 * to Instance, and Encrypt and Decrypt pass byte arrays straight to the VZAes object created by
 * the private constructor.
 */
using System;


namespace mypkg
{
    /// <summary>
    /// 自定义加密算法(单例)
    /// </summary>
    public class CustomEncryption : Encryption
    {
        /// <summary>
        /// Lazy in its default mode runs this factory once, even under concurrent first access.
        /// </summary>
        private static readonly Lazy<CustomEncryption> _lazy = 
            new Lazy<CustomEncryption>(() =>
            {
                return new CustomEncryption();
            });

        public static CustomEncryption Instance { get { return _lazy.Value; } }

        /// <summary>
        /// 实际的算法类
        /// </summary>
        public Tools.VZAes aes = null;

        private CustomEncryption()
        {
            aes = new Tools.VZAes("YOUR_ENCRYPTION_KEY");
        }

        public byte[] Encrypt(byte[] source)
        {
            var bytes = aes.EncryptBytesToBytes_Aes(source);
            return bytes;
        }

        public byte[] Decrypt(byte[] source)
        {
            var bytes = aes.DecryptBytesFromBytes_Aes(source);
            return bytes;
        }
    }
}
