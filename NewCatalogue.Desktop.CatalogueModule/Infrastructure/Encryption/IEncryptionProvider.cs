/*
 * Contract for turning a plain string into an encrypted string and back again.
 */
namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption
{
    public interface IEncryptionProvider
    {
        string EncryptString(string plainText);
        string DecryptString(string encryptedText);
    }
}
