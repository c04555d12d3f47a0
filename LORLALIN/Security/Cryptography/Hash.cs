using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace LORLALIN.Security.Cryptography
{
    /// <summary>
    /// Collection of hashing methods.
    /// </summary>
    public sealed class Hash
    {
        /// <summary>
        /// Compute MD5 hash to byte array.
        /// </summary>
        /// <param name="input">The input.</param>
        /// <returns>The hash.</returns>
        public static byte[] GetMD5Hash(byte[] input)
        {
            // MD5 and SHA-256 give 16-byte and 32-byte digests; ComputeHash throws on null input.
            var hash = MD5.Create();
            var result = hash.ComputeHash(input);
            // The disposal only happens on success; if ComputeHash throws, the algorithm is left
            // undisposed.
            hash.Dispose();
            return result;
        }

        /// <summary>
        /// Compute MD5 hash to byte array.
        /// </summary>
        /// <param name="input">The input.</param>
        /// <returns>The hash.</returns>
        public static byte[] GetMD5Hash(string input) =>
            GetMD5Hash(Encoding.UTF8.GetBytes(input));

        /// <summary>
        /// Compute MD5 hash to byte array.
        /// </summary>
        /// <param name="input">The input.</param>
        /// <returns>The hash.</returns>
        public static byte[] GetMD5HashFromBase64(string input) =>
            GetMD5Hash(SafeConvert.FromBase64(input));

        /// <summary>
        /// Compute MD5 hash to base64 string.
        /// </summary>
        /// <param name="input">The input.</param>
        /// <returns>The hash.</returns>
        public static string GetBase64MD5Hash(byte[] input) =>
            SafeConvert.ToBase64(GetMD5Hash(input));

        /// <summary>
        /// Compute MD5 hash to base64 string.
        /// </summary>
        /// <param name="input">The input.</param>
        /// <returns>The hash.</returns>
        public static string GetBase64MD5Hash(string input) =>
            SafeConvert.ToBase64(GetMD5Hash(input));

        /// <summary>
        /// Compute MD5 hash to base64 string.
        /// </summary>
        /// <param name="input">The input.</param>
        /// <returns>The hash.</returns>
        public static string GetBase64MD5HashFromBase64(string input) =>
            GetBase64MD5Hash(SafeConvert.FromBase64(input));

        /// <summary>
        /// Computes the SHA256 hash value for the specified byte array.
        /// </summary>
        /// <param name="input">The input for which to compute the hash code.</param>
        /// <returns>The computed hash code.</returns>
        public static byte[] GetSHA256Hash(byte[] input)
        {
            var hash = new SHA256Managed();
            var result = hash.ComputeHash(input);
            // Clear releases the algorithm's resources; the returned array is unaffected.
            hash.Clear();
            return result;
        }

        /// <summary>
        /// Computes the SHA256 hash value for the specified string.
        /// </summary>
        /// <param name="input">The input for which to compute the hash code.</param>
        /// <returns>The computed hash code.</returns>
        public static byte[] GetSHA256Hash(string input) =>
            GetSHA256Hash(Encoding.UTF8.GetBytes(input));

        /// <summary>
        /// Computes the SHA256 hash value for the specified string.
        /// </summary>
        /// <param name="input">The input for which to compute the hash code.</param>
        /// <returns>The computed hash code.</returns>
        public static byte[] GetSHA256HashFromBase64(string input) =>
            GetSHA256Hash(Convert.FromBase64String(input));

        /// <summary>
        /// Computes the SHA256 hash value for the specified byte array.
        /// </summary>
        /// <param name="input">The input for which to compute the hash code.</param>
        /// <returns>The computed hash code.</returns>
        public static string GetBase64SHA256Hash(byte[] input) =>
            Convert.ToBase64String(GetSHA256Hash(input));

        /// <summary>
        /// Computes the SHA256 hash value for the specified string.
        /// </summary>
        /// <param name="input">The input for which to compute the hash code.</param>
        /// <returns>The computed hash code.</returns>
        public static string GetBase64SHA256Hash(string input) =>
            Convert.ToBase64String(GetSHA256Hash(input));

        /// <summary>
        /// Computes the SHA256 hash value for the specified byte array.
        /// </summary>
        /// <param name="input">The input for which to compute the hash code.</param>
        /// <returns>The computed hash code.</returns>
        public static string GetBase64SHA256HashFromBase64(string input) =>
            GetBase64SHA256Hash(Convert.FromBase64String(input));
    }
}
