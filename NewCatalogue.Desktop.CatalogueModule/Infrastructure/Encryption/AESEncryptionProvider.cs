/*
 * Encrypts and decrypts strings with the Rijndael option of the Symmetric helper, deriving both
 * the key and the initialization vector from one passphrase given to the constructor. Text becomes
 * UTF-8 bytes before encryption and is read back as UTF-8 after decryption, so the two methods are
 * inverse steps over the same key and vector.
 */
using System.Linq;
using System.Text;
using LORLALIN.Security.Cryptography;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption
{
    public class AESEncryptionProvider : IEncryptionProvider
    {
        private readonly byte[] encryptionKeyBytes;
        private readonly byte[] encryptionInitVectorBytes;

        public AESEncryptionProvider(string encryptionKey)
        {
            encryptionKeyBytes = Symmetric.MakeKey(encryptionKey, Symmetric.Algorithm.Rijndael);
            // The vector comes from the passphrase reversed, so "abc" gives "cba" and one string
            // fixes both values.
            encryptionInitVectorBytes = Symmetric.MakeIV(new string(encryptionKey.Reverse().ToArray()), Symmetric.Algorithm.Rijndael);
        }

        public string DecryptString(string encryptedText)
        {
            byte[] decryptedData = Symmetric.DecryptFromBase64(encryptedText, encryptionKeyBytes, encryptionInitVectorBytes, Symmetric.Algorithm.Rijndael);
            return Encoding.UTF8.GetString(decryptedData);
        }

        public string EncryptString(string plainText)
        {
            return Symmetric.EncryptToBase64(Encoding.UTF8.GetBytes(plainText), encryptionKeyBytes, encryptionInitVectorBytes, Symmetric.Algorithm.Rijndael);
        }
    }
}
