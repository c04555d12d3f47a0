/*
 * Loads and stores interface settings as one encrypted JSON string kept under the
 * InterfaceSettings user-preference name. Reading fetches that string, decrypts it and
 * deserialises it into the model. If nothing is stored, or deserialisation yields null, a default
 * model is built instead. Saving runs the same chain in reverse: serialise, encrypt, store. Both
 * directions go through the same injected encryption provider, so a value written with one
 * provider can only be read back with a matching one.
 */
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using System.IO;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings
{
    public interface IInterfaceSettingsManager
    {
        InterfaceSettingsModel GetInterfaceSettings();
        void SaveInterfaceSettings(InterfaceSettingsModel interfaceSettings);
    }

    public class InterfaceSettingsManager : IInterfaceSettingsManager
    {
        #region Initialization

        private IUserPreferencesProvider _userPreferencesProvider;
        private IEncryptionProvider _aesEncryptionProvider;
        public InterfaceSettingsManager(IUserPreferencesProvider userPreferencesProvider, IEncryptionProvider aesEncryptionProvider)
        {
            _userPreferencesProvider = userPreferencesProvider;
            _aesEncryptionProvider = aesEncryptionProvider;
        }

        #endregion

        #region Public Methods

        public InterfaceSettingsModel GetInterfaceSettings()
        {
            InterfaceSettingsModel interfaceSettingsModel = null;
            string encryptedInterfaceSettingsPreferenceValue = _userPreferencesProvider.GetSinglePreferenceValue(
                UserPreferencesNames.InterfaceSettings.ToString());
            // A missing or empty stored value skips decryption entirely, so a fresh profile falls
            // through to the defaults below.
            if (!string.IsNullOrEmpty(encryptedInterfaceSettingsPreferenceValue))
            {
                string unencryptedInterfaceSettingsPreferenceValue = _aesEncryptionProvider.DecryptString(encryptedInterfaceSettingsPreferenceValue);
                interfaceSettingsModel = InterfaceSettingsModel.FromJson(unencryptedInterfaceSettingsPreferenceValue);
            }
            // Also reached when the decrypted text is the JSON literal null. A stored model that
            // merely lacks ComSettings or VKAT500Settings is returned as-is, with that part still
            // null. The defaults are not persisted here, so they are rebuilt on every call until
            // SaveInterfaceSettings runs.
            if (interfaceSettingsModel == null)
            {
                interfaceSettingsModel = new InterfaceSettingsModel();
                interfaceSettingsModel.ComSettings = new ComSettings();
                interfaceSettingsModel.ComSettings.TransferZeroValues = false;

                interfaceSettingsModel.VKAT500Settings = new VKAT500Settings();
                interfaceSettingsModel.VKAT500Settings.TransferZeroValues = false;
                // Resolving the default directory also creates that folder on disk.
                interfaceSettingsModel.VKAT500Settings.VCAT500Directory = TargetLocation();
                interfaceSettingsModel.VKAT500Settings.Encoding = VKAT500Encding.UTF8;
            }
            return interfaceSettingsModel;
        }

        /// <summary>
        /// Serialises the whole model, including null members, and stores the encrypted result
        /// under the same preference name that GetInterfaceSettings reads.
        /// </summary>
        public void SaveInterfaceSettings(InterfaceSettingsModel interfaceSettings)
        {
            string unencryptedInterfaceSettingsPreferenceValue = InterfaceSettingsModel.ToJson(interfaceSettings);
            string encryptedInterfaceSettingsPreferenceValue = _aesEncryptionProvider.EncryptString(unencryptedInterfaceSettingsPreferenceValue);

            _userPreferencesProvider.SaveSingleUserPreference(
                UserPreferencesNames.InterfaceSettings.ToString(),
                encryptedInterfaceSettingsPreferenceValue
            );
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Combines the user's Personal folder with the configured VCAT500Subdirectory name and
        /// creates the folder if it does not exist yet. Exceptions from CreateDirectory, such as
        /// denied access, propagate up through GetInterfaceSettings.
        /// </summary>
        private string TargetLocation()
        {
            string targetDir = Path.Combine(
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal),
                Settings.Default.VCAT500Subdirectory
                );

            if (!Directory.Exists(targetDir))
            {
                Directory.CreateDirectory(targetDir);
            }

            return targetDir;
        }

        #endregion
    }
}
