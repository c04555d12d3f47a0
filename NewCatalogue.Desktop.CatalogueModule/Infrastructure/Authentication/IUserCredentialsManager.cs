/*
 * Contract for reading back the user's saved credentials and storing them as one UserCredentials
 * value.
 */
using NewCatalogue.Desktop.Interfaces.DataStructures;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Authentication
{
    public interface IUserCredentialsManager
    {
        UserCredentials GetSavedCredentials();
        void SaveCredentials(UserCredentials userCredentials);
    }
}
