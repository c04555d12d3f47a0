/*
 * Each call builds a new provider from the same fixed passphrase.
 */
namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption
{
    public static class AESEncryptionProviderFactory
    {
        public static AESEncryptionProvider GetAESEncryptionProvider()
        {
            return new AESEncryptionProvider("ENCRYPTION_KEY_PLACEHOLDER");
        }
    }
}
