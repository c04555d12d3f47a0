/*
 * Stores proxy settings in the user preferences under the name ProxySettings as encrypted JSON.
 * SaveProxySettings serializes and then encrypts; GetProxySettings decrypts and then deserializes.
 * Reading needs a provider able to decrypt what was written. Reading has no catch, so a decryption
 * or JSON error reaches the caller.
 */
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings
{
    public class ProxySettingsManager : IProxySettingsManager
    {
        private IUserPreferencesProvider _userPreferencesProvider;
        private IEncryptionProvider _aesEncryptionProvider;

        public ProxySettingsManager(IUserPreferencesProvider userPreferencesProvider, IEncryptionProvider aesEncryptionProvider)
        {
            _userPreferencesProvider = userPreferencesProvider;
            _aesEncryptionProvider = aesEncryptionProvider;
        }

        public ProxySettingsModel GetProxySettings()
        {
            ProxySettingsModel result = null;
            string proxySettingsJson = _userPreferencesProvider.GetSinglePreferenceValue(UserPreferencesNames.ProxySettings.ToString());
            // Despite its name, the stored value is the encrypted text. An empty or missing value
            // returns null, meaning no proxy settings were saved.
            if (!string.IsNullOrEmpty(proxySettingsJson))
            {
                result = ProxySettingsModel.FromJson(_aesEncryptionProvider.DecryptString(proxySettingsJson));
            }

            return result;
        }

        public void SaveProxySettings(ProxySettingsModel proxySettings)
        {
            string jsonString = ProxySettingsModel.ToJson(proxySettings);
            string encryptedValue = _aesEncryptionProvider.EncryptString(jsonString);
            _userPreferencesProvider.SaveSingleUserPreference(UserPreferencesNames.ProxySettings.ToString(), encryptedValue);
        }
    }
}
