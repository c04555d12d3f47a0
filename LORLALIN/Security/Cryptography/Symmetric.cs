/*
 * Encrypts and decrypts bytes, strings, Base64 text and streams with a chosen .NET symmetric
 * cipher. Rijndael is the default, and the algorithm's default mode and padding are used. Apart
 * from Decrypt's early return on empty input, every overload ends in one of two stream methods.
 * These create the algorithm, build an encryptor or decryptor from key and IV, and pump data
 * through a CryptoStream. String keys and IVs are first fitted by MakeKey and MakeIV to the
 * lengths the algorithm reports. Text is always UTF-8.
 */
namespace LORLALIN.Security.Cryptography
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Security.Cryptography;
    using System.Text;

    public sealed class Symmetric
    {
        /// <summary>
        /// The stream methods read and write in chunks of this many bytes, 32 KB.
        /// </summary>
        private const int BufferSize = 0x8000;

        public enum Algorithm
        {
            Aes,
            DES,
            RC2,
            Rijndael,
            TripleDES
        }

        /// <summary>
        /// Returns a new algorithm instance, which every caller here disposes with using; an enum
        /// value outside the listed cases throws ArgumentOutOfRangeException.
        /// </summary>
        public static SymmetricAlgorithm GetAlgorithm(Algorithm algorithm = Algorithm.Rijndael)
        {
            SymmetricAlgorithm symmetricAlgorithm;
            switch (algorithm)
            {
                case Algorithm.Aes:
                    symmetricAlgorithm = Aes.Create();
                    break;

                case Algorithm.DES:
                    symmetricAlgorithm = DES.Create();
                    break;

                case Algorithm.RC2:
                    symmetricAlgorithm = RC2.Create();
                    break;

                case Algorithm.Rijndael:
                    symmetricAlgorithm = Rijndael.Create();
                    break;

                case Algorithm.TripleDES:
                    symmetricAlgorithm = TripleDES.Create();
                    break;

                default:
                    throw new ArgumentOutOfRangeException("algorithm");
            }
            return symmetricAlgorithm;
        }

        /// <summary>
        /// The IV length in bytes is the smallest block size of the algorithm's first legal range:
        /// a minimum of 128 bits gives 16 bytes. The temporary instance exists only to read that
        /// size.
        /// </summary>
        public static byte[] MakeIV(string input, Algorithm algorithm = Algorithm.Rijndael)
        {
            using (SymmetricAlgorithm cryptoService = GetAlgorithm(algorithm))
            {
                return MakeKeyOrIV(input, cryptoService.LegalBlockSizes[0].MinSize / 8);
            }
        }

        public static byte[] MakeIV(byte[] input, Algorithm algorithm = Algorithm.Rijndael)
        {
            using (SymmetricAlgorithm cryptoService = GetAlgorithm(algorithm))
            {
                return MakeKeyOrIV(input, cryptoService.LegalBlockSizes[0].MinSize / 8);
            }
        }

        /// <summary>
        /// The key length in bytes is the largest size of the algorithm's first legal key range: a
        /// maximum of 256 bits gives 32 bytes.
        /// </summary>
        public static byte[] MakeKey(string input, Algorithm algorithm = Algorithm.Rijndael)
        {
            using (SymmetricAlgorithm cryptoService = GetAlgorithm(algorithm))
            {
                return MakeKeyOrIV(input, cryptoService.LegalKeySizes[0].MaxSize / 8);
            }
        }

        public static byte[] MakeKey(byte[] input, Algorithm algorithm = Algorithm.Rijndael)
        {
            using (SymmetricAlgorithm cryptoService = GetAlgorithm(algorithm))
            {
                return MakeKeyOrIV(input, cryptoService.LegalKeySizes[0].MaxSize / 8);
            }
        }

        /// <summary>
        /// The text is UTF-8 encoded first, so a null string throws and an empty one fails the
        /// length check below.
        /// </summary>
        public static byte[] MakeKeyOrIV(string input, int targetLength)
        {
            return MakeKeyOrIV(Encoding.UTF8.GetBytes(input), targetLength);
        }

        /// <summary>
        /// Stretches or truncates input to exactly targetLength bytes by repeating it from the
        /// start: {1, 2, 3} to 8 gives 1, 2, 3, 1, 2, 3, 1, 2, and to 2 gives 1, 2.
        /// </summary>
        public static byte[] MakeKeyOrIV(byte[] input, int targetLength)
        {
            if (input == null)
            {
                throw new ArgumentNullException("input");
            }
            if (input.Length == 0)
            {
                throw new ArgumentException("input length may not be zero");
            }
            int index = 0;
            List<byte> list = new List<byte>(input);
            while (list.Count < targetLength)
            {
                // index stays below list.Count, because each step appends one byte and advances
                // index by one.
                list.Add(list[index++]);
            }
            while (list.Count > targetLength)
            {
                list.RemoveAt(list.Count - 1);
            }
            return list.ToArray();
        }

        /// <summary>
        /// Wraps the bytes in memory streams and runs the stream overload. The output is read with
        /// ToArray after that overload's CryptoStream has closed it, which MemoryStream allows.
        /// </summary>
        public static byte[] Encrypt(byte[] input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            MemoryStream inputStream = new MemoryStream(input);
            MemoryStream outputStream = new MemoryStream();
            Encrypt(inputStream, outputStream, key, iv, algorithm);
            byte[] buffer = outputStream.ToArray();
            outputStream.Close();
            return buffer;
        }

        public static byte[] Encrypt(string input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Encrypt(Encoding.UTF8.GetBytes(input), key, iv, algorithm);
        }

        public static string EncryptToBase64(byte[] input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Convert.ToBase64String(Encrypt(input, key, iv, algorithm));
        }

        public static string EncryptToBase64(string input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Convert.ToBase64String(Encrypt(input, key, iv, algorithm));
        }

        /// <summary>
        /// Disposing the CryptoStream writes the final padded block and also closes outputStream,
        /// so the caller cannot keep writing to it. The input is read from its current position to
        /// its end.
        /// </summary>
        public static void Encrypt(Stream inputStream, Stream outputStream, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            using (SymmetricAlgorithm cryptoService = GetAlgorithm(algorithm))
            using (ICryptoTransform transform = cryptoService.CreateEncryptor(key, iv))
            using (CryptoStream stream = new CryptoStream(outputStream, transform, CryptoStreamMode.Write))
            {
                byte[] buffer = new byte[BufferSize];
                int bytesRead;
                // Read returns 0 only at the end of input, which ends the loop; partial reads are
                // written as they arrive.
                while ((bytesRead = inputStream.Read(buffer, 0, BufferSize)) > 0)
                {
                    stream.Write(buffer, 0, bytesRead);
                }
            }
        }

        /// <summary>
        /// The string overloads derive key and IV from text through MakeKey and MakeIV for the same
        /// algorithm, so decryption needs identical strings and the same algorithm.
        /// </summary>
        public static byte[] Encrypt(string input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Encrypt(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }

        public static string EncryptToBase64(byte[] input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Convert.ToBase64String(Encrypt(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm));
        }

        public static string EncryptToBase64(string input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Convert.ToBase64String(Encrypt(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm));
        }

        public static void Encrypt(Stream inputStream, Stream outputStream, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            Encrypt(inputStream, outputStream, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }

        /// <summary>
        /// The mirror of the stream Encrypt: the CryptoStream reads and decrypts inputStream, and
        /// the plaintext is copied out in chunks. Disposing the CryptoStream closes inputStream but
        /// leaves outputStream open.
        /// </summary>
        public static void Decrypt(Stream inputStream, Stream outputStream, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            using (SymmetricAlgorithm cryptoService = GetAlgorithm(algorithm))
            using (ICryptoTransform transform = cryptoService.CreateDecryptor(key, iv))
            using (CryptoStream stream = new CryptoStream(inputStream, transform, CryptoStreamMode.Read))
            {
                byte[] buffer = new byte[BufferSize];
                int bytesRead;
                while ((bytesRead = stream.Read(buffer, 0, BufferSize)) > 0)
                {
                    outputStream.Write(buffer, 0, bytesRead);
                }
            }
        }

        public static byte[] Decrypt(byte[] input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            // Null or empty input is returned unchanged without touching the cipher; through
            // DecryptString an empty array yields an empty string.
            if ((input == null) || (input.Length == 0))
            {
                return input;
            }
            MemoryStream inputStream = new MemoryStream(input);
            MemoryStream outputStream = new MemoryStream();
            Decrypt(inputStream, outputStream, key, iv, algorithm);
            byte[] buffer = outputStream.ToArray();
            outputStream.Close();
            return buffer;
        }

        /// <summary>
        /// Decrypted bytes are decoded as UTF-8, matching how the string Encrypt overloads encode
        /// text.
        /// </summary>
        public static string DecryptString(byte[] input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Encoding.UTF8.GetString(Decrypt(input, key, iv, algorithm));
        }

        /// <summary>
        /// The Base64 text is decoded before decrypting, and malformed Base64 throws
        /// FormatException from Convert.FromBase64String.
        /// </summary>
        public static byte[] DecryptFromBase64(string input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Decrypt(Convert.FromBase64String(input), key, iv, algorithm);
        }

        public static string DecryptStringFromBase64(string input, byte[] key, byte[] iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Encoding.UTF8.GetString(Decrypt(Convert.FromBase64String(input), key, iv, algorithm));
        }

        /// <summary>
        /// Each string-keyed decrypt overload derives key and IV exactly like its encrypt
        /// counterpart, then delegates to the byte-keyed version.
        /// </summary>
        public static byte[] Decrypt(byte[] input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return Decrypt(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }

        public static string DecryptString(byte[] input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return DecryptString(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }

        public static byte[] DecryptFromBase64(string input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return DecryptFromBase64(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }

        public static string DecryptStringFromBase64(string input, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            return DecryptStringFromBase64(input, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }

        public static void Decrypt(Stream inputStream, Stream outputStream, string key, string iv, Algorithm algorithm = Algorithm.Rijndael)
        {
            Decrypt(inputStream, outputStream, MakeKey(key, algorithm), MakeIV(iv, algorithm), algorithm);
        }
    }
}
