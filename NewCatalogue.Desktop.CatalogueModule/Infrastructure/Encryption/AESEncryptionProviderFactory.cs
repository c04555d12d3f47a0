namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption
{
    public static class AESEncryptionProviderFactory
    {
        public static AESEncryptionProvider GetAESEncryptionProvider()
        {
            AESEncryptionProvider aesEncryptionProvider = new AESEncryptionProvider("ENCRYPTION_KEY_PLACEHOLDER");
            return aesEncryptionProvider;
        }
    }
}
