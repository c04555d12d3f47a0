using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace LORLALIN.Security.Cryptography
{
    /// <summary>
    /// Collection of asymmetric operation methods.
    /// </summary>
    public sealed class Asymmetric
    {
        /// <summary>
        /// Each call creates a new provider, which the caller disposes.
        /// </summary>
        private static RSACryptoServiceProvider CreateProvider()
        {
            return new RSACryptoServiceProvider();
        }

        /// <summary>
        /// Create new key pair for asymmetric encryption.
        /// </summary>
        /// <param name="publicKey">Output public key.</param>
        /// <param name="privateKey">Output private key.</param>
        public static void CreateKeyPair(out string publicKey, out string privateKey)
        {
            // Create a new RSA algorithm and key 
            using (var key = RSA.Create())
            {
                // Extract the public and private keys in XML format
                publicKey = key.ToXmlString(false);
                // The XML with true includes the private parameters, so this string holds the whole
                // key pair.
                privateKey = key.ToXmlString(true);
            }
        }

        /// <summary>
        /// Encrypt data with OAEP padding.
        /// </summary>
        /// <param name="input">Input data to encrypt.</param>
        /// <param name="publicKeyXml">Public key in XML format.</param>
        /// <returns>Output encrypted data.</returns>
        public static byte[] Encrypt(byte[] input, string publicKeyXml)
        {
            using (var key = CreateProvider())
            {
                key.FromXmlString(publicKeyXml);
                // Passing true selects OAEP padding with SHA-1; the input must be shorter than the key
                // size minus 42 bytes, which is 214 bytes for a 2048-bit key, otherwise
                // CryptographicException is thrown.
                return key.Encrypt(input, true);
            }
        }

        /// <summary>
        /// Strings are UTF-8 encoded, so Decrypt must use UTF-8 to recover them.
        /// </summary>
        public static byte[] Encrypt(string input, string publicKeyXml) =>
            Encrypt(Encoding.UTF8.GetBytes(input), publicKeyXml);

        public static string EncryptStringToBase64(string input, string publicKeyXml) =>
            Convert.ToBase64String(Encrypt(Encoding.UTF8.GetBytes(input), publicKeyXml));

        /// <summary>
        /// Decrypt OAEP padded data.
        /// </summary>
        /// <param name="input">Input data to decrypt.</param>
        /// <param name="privateKeyXml">Private key in XML format.</param>
        /// <returns>Output decrypted data.</returns>
        public static byte[] Decrypt(byte[] input, string privateKeyXml)
        {
            using (var key = CreateProvider())
            {
                key.FromXmlString(privateKeyXml);
                // This must match the OAEP setting used in Encrypt; a wrong key or corrupted data
                // throws CryptographicException.
                return key.Decrypt(input, true);
            }
        }

        public static string DecryptString(byte[] input, string privateKeyXml) =>
            Encoding.UTF8.GetString(Decrypt(input, privateKeyXml));

        /// <summary>
        /// The Base64 text is expected to be standard Base64, as written by EncryptStringToBase64;
        /// invalid text throws FormatException.
        /// </summary>
        public static string DecryptStringFromBase64(string input, string privateKeyXml) =>
            Encoding.UTF8.GetString(Decrypt(Convert.FromBase64String(input), privateKeyXml));
    }
}
