/*
 * Keeps one set of login credentials in the user preferences store. SaveCredentials turns them
 * into JSON, encrypts that text with the injected encryption provider and writes it under the
 * preference name UserCredentials; GetSavedCredentials reverses those steps in the opposite order.
 * Stored text can only be read back through a provider that can decrypt what the writing provider
 * produced. Reading turns a missing value or a failed step into null, and logs the failure.
 */
using System;
using Newtonsoft.Json;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using NewCatalogue.Desktop.Interfaces.DataStructures;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Authentication
{
    public class UserCredentialsManager : IUserCredentialsManager
    {
        private IEncryptionProvider _encryptionProvider;
        private IUserPreferencesProvider _userPreferencesProvider;
        private ILogger _logger;

        internal UserCredentialsManager(
            IEncryptionProvider encryptionProvider,
            IUserPreferencesProvider userPreferencesProvider,
            ILogger logger)
        {
            _encryptionProvider = encryptionProvider;
            _userPreferencesProvider = userPreferencesProvider;
            _logger = logger;
        }

        public void SaveCredentials(UserCredentials userCredentials)
        {
            // Null credentials serialize as the JSON text null, which is still encrypted and
            // stored.
            string jsonString = JsonConvert.SerializeObject(userCredentials);
            string encryptedCredentials = _encryptionProvider.EncryptString(jsonString);
            _userPreferencesProvider.SaveSingleUserPreference(UserPreferencesNames.UserCredentials.ToString(), encryptedCredentials);
        }

        public UserCredentials GetSavedCredentials()
        {
            UserCredentials result = null;
            try
            {
                string encryptedCredentials = _userPreferencesProvider.GetSinglePreferenceValue(UserPreferencesNames.UserCredentials.ToString());

                // An absent or empty stored value means nothing was saved, so null is returned
                // without trying to decrypt.
                if (string.IsNullOrEmpty(encryptedCredentials))
                {
                    return null;
                }

                string decryptedCredentials = _encryptionProvider.DecryptString(encryptedCredentials);
                if (string.IsNullOrEmpty(decryptedCredentials))
                {
                    return null;
                }

                result = JsonConvert.DeserializeObject<UserCredentials>(decryptedCredentials);
            }
            catch (Exception exception)
            {
                // Any failure while reading, decrypting or parsing is logged, and the method falls
                // through to return null. If the logger itself throws, that exception leaves this
                // method.
                _logger.LogException("GetSavedCredentials", exception);
            }

            return result;
        }
    }
}
