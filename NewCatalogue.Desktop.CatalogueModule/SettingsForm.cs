/*
 * Shows a two-tab settings dialog, one tab for proxy settings and one for interface export
 * settings. Construction runs the designer layout, then reads the stored proxy and interface
 * models and copies them into the controls. The two checkbox handlers enable or disable the
 * dependent input panels. Each OK handler builds a model from the controls and validates it. Proxy
 * input must be an absolute http or https address, and it must pass a test download when the proxy
 * is on. The interface export folder must exist and be writable. A valid model is saved through a
 * settings manager, and the whole application then exits. Both Cancel buttons exit without saving.
 */
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using System;
using System.Drawing;
using System.Net;
using System.Text;
using System.Windows.Forms;
using CatalogueModuleResources = NewCatalogue.Desktop.CatalogueModule.Resources;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;

namespace NewCatalogue.Desktop.CatalogueModule
{
    /// <summary>
    /// The settings form to adjust proxy server and interface settings.
    /// </summary>
    public partial class SettingsForm : Form
    {
        /// <summary>
        /// Contains the configuration parameters for the settings form.
        /// </summary>
        private SettingsFormConfiguration _configuration;

        /// <summary>
        /// A new instance of the SettingsForm.
        /// </summary>
        public SettingsForm() : this(new SettingsFormConfiguration())
        {
        }

        /// <summary>
        /// Creates a new instance of the settings form.
        /// </summary>
        /// <param name="configuration">The configuration parameters for the settings form.</param>
        public SettingsForm(SettingsFormConfiguration configuration)
        {
            // Stored before anything else so that TestConnection can later read
            // TestConnectionAddress from it.
            _configuration = configuration;
            // Must run before InitializeControls, because that method writes into the controls
            // created here and would hit null fields otherwise.
            InitializeComponent();
            InitializeControls();

            // Replaces the designer's fixed title with the caption passed in the configuration.
            this.Text = configuration.ApplicationCaption;
            if (!string.IsNullOrEmpty(configuration.ApplicationIcon))
            {
                // The icon is only looked up when a name is given; otherwise the form keeps its
                // default icon.
                this.Icon = Properties.Settings.Default.GetIcon(configuration.ApplicationIcon);
            }
        }

        /// <summary>
        /// Initializes the content of the form's controls.
        /// </summary>
        private void InitializeControls()
        {
            // === Proxy Settings === //
            var proxySettingsModel = ReadProxySettings();
            if (proxySettingsModel != null)
            {
                UseProxyServerCheckbox.Checked = proxySettingsModel.UseProxyServer;
                AuthenticationRequiredCheckbox.Checked = proxySettingsModel.AuthenticationRequired;
                ProxyServerAddressTextbox.Text = proxySettingsModel.BuildProxyServerURI().ToString();
                UserNameTextbox.Text = proxySettingsModel.UserName;
                UserPasswordTextbox.Text = proxySettingsModel.Password;
                ProxyServerAddressPanel.Enabled = proxySettingsModel.UseProxyServer;
                this.AuthenticationRequiredCheckbox.Enabled = proxySettingsModel.UseProxyServer;
                UserNameLayoutPanel.Enabled = proxySettingsModel.UseProxyServer && proxySettingsModel.AuthenticationRequired;
                UserPassswordLayoutPanel.Enabled = proxySettingsModel.UseProxyServer && proxySettingsModel.AuthenticationRequired;
            }
            else
            {
                // Both boxes are already unchecked by the designer, so these assignments raise no
                // events, and all dependent panels keep their designer state of disabled.
                AuthenticationRequiredCheckbox.Checked = false;
                UseProxyServerCheckbox.Checked = false;
            }

            // === Interface Settings === //
            var interfaceSettingsModel = ReadInterfaceSettings();

            if (interfaceSettingsModel != null)
            {
                comTransferZeroValuesCheckbox.Checked = interfaceSettingsModel.ComSettings.TransferZeroValues;
                comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Checked = interfaceSettingsModel.ComSettings.AddNumbersToWorkDescriptionsForCartTransfer;
                vkat500TransferZeroValuesCheckbox.Checked = interfaceSettingsModel.VKAT500Settings.TransferZeroValues;
                vkat500SettingPathTextBox.Text = interfaceSettingsModel.VKAT500Settings.VCAT500Directory;
                // If the stored encoding matches neither UTF8 nor ANSI, both radio buttons stay
                // unchecked.
                vkat500Utf8RadioButton.Checked = interfaceSettingsModel.VKAT500Settings.Encoding == VKAT500Encding.UTF8;
                vkat500AnsiRadioButton.Checked = interfaceSettingsModel.VKAT500Settings.Encoding == VKAT500Encding.ANSI;
                // The folder browser's SelectedPath, not the read-only text box, is the value that
                // BuildInterfaceSettingsModelFromControlsInputs validates and saves.
                vkat500SettingPathFolderBrowser.SelectedPath = interfaceSettingsModel.VKAT500Settings.VCAT500Directory;
            }
            else
            {
                // With nothing stored, UTF-8 is preselected and the path box is left empty.
                vkat500SettingPathTextBox.Text = "";
                vkat500Utf8RadioButton.Checked = true;
                vkat500AnsiRadioButton.Checked = false;
            }
            // This covers both a missing model and a stored empty directory. The default becomes
            // Documents, then VCAT500Subdirectory, then VCAT500FilePath. The text box is not
            // updated, so it stays empty while the dialog points at the default.
            if (string.IsNullOrEmpty(vkat500SettingPathFolderBrowser.SelectedPath))
            {
                // TargetLocation creates the subdirectory as a side effect, so merely opening the
                // form can create a folder in the user's Documents.
                string defaultPath = System.IO.Path.Combine(this.TargetLocation(), Properties.Settings.Default.VCAT500FilePath);
                vkat500SettingPathFolderBrowser.SelectedPath = defaultPath;
            }


            // Runs last so that the resource texts replace the designer's literal English and
            // German texts. Group box titles and radio button texts keep their designer values.
            InitializeTranslations();
        }

        /// <summary>
        /// Initializes the translations of the form controls.
        /// </summary>
        private void InitializeTranslations()
        {
            // === Proxy Settings === //
            this.ProxySettingsTab.Text = CatalogueModuleResources.Translations.L_PROXY_CONFIGURATION;
            this.ConfigureProxySettingsLabel.Text = CatalogueModuleResources.Translations.L_CONFIGURE_PROXY_SETTINGS;
            this.ConfigureProxySettingsText.Text = CatalogueModuleResources.Translations.L_CONFIGURE_PROXY_SETTINGS_DESC;
            this.UseProxyServerCheckbox.Text = CatalogueModuleResources.Translations.L_USE_PROXY_SERVER;
            this.AuthenticationRequiredCheckbox.Text = CatalogueModuleResources.Translations.L_AUTHENTICATION_REQUIRED;
            this.ProxyServerAddressLabel.Text = CatalogueModuleResources.Translations.L_PROXY_SERVER_ADDRESS;
            this.UserNameLabel.Text = CatalogueModuleResources.Translations.L_USERNAME;
            this.UserPasswordLabel.Text = CatalogueModuleResources.Translations.L_PASSWORD;
            this.TestSettingsLinkLabel.Text = CatalogueModuleResources.Translations.L_TEST_SETTINGS;
            this.ProxySettingsOKButton.Text = CatalogueModuleResources.Translations.C_OK;
            this.ProxySettingsCancelButton.Text = CatalogueModuleResources.Translations.C_CANCEL;

            // === Interface Settings === //
            this.InterfaceSettingsOKButton.Text = CatalogueModuleResources.Translations.C_OK;
            this.InterfaceSettingsCancelButton.Text = CatalogueModuleResources.Translations.C_CANCEL;
            this.InterfaceSettingsTab.Text = CatalogueModuleResources.Translations.L_INTERFACE_SETTINGS_TAB;
            // The COM and VKAT500 zero-value checkboxes share one resource string.
            this.comTransferZeroValuesCheckbox.Text = CatalogueModuleResources.Translations.L_INTERFACE_SETTINGS_TRANSFER_ZERO_VALUES;
            this.comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Text = CatalogueModuleResources.Translations.L_INTERFACE_SETTINGS_ADD_NUMBERS_TO_WORK_DESCRIPTIONS_FOR_CART_TRANSFER;
            this.vkat500TransferZeroValuesCheckbox.Text = CatalogueModuleResources.Translations.L_INTERFACE_SETTINGS_TRANSFER_ZERO_VALUES;
            this.vkat500SettingPathButton.Text = CatalogueModuleResources.Translations.L_INTERFACE_SETTINGS_PATH;
            this.interfaceSettingsEncodingLabel.Text = CatalogueModuleResources.Translations.L_INTERFACE_SETTINGS_ENCODING;
        }

        /// <summary>
        /// Unchecking only disables panels and leaves AuthenticationRequiredCheckbox.Checked
        /// untouched. Re-checking the proxy therefore restores the user panels exactly when
        /// authentication was still ticked.
        /// </summary>
        private void UseProxyServerCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            if (UseProxyServerCheckbox.Checked)
            {
                ProxyServerAddressPanel.Enabled = true;
                this.AuthenticationRequiredCheckbox.Enabled = true;
                if (this.AuthenticationRequiredCheckbox.Checked)
                {
                    UserNameLayoutPanel.Enabled = true;
                    UserPassswordLayoutPanel.Enabled = true;
                }
            }
            else
            {
                ProxyServerAddressPanel.Enabled = false;
                this.AuthenticationRequiredCheckbox.Enabled = false;
                UserNameLayoutPanel.Enabled = false;
                UserPassswordLayoutPanel.Enabled = false;
            }
        }

        /// <summary>
        /// This handler ignores the proxy checkbox. A user can only reach it while the proxy is on,
        /// because the authentication box is disabled otherwise.
        /// </summary>
        private void AuthenticationRequiredCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            if (AuthenticationRequiredCheckbox.Checked)
            {
                UserNameLayoutPanel.Enabled = true;
                UserPassswordLayoutPanel.Enabled = true;
            }
            else
            {
                UserNameLayoutPanel.Enabled = false;
                UserPassswordLayoutPanel.Enabled = false;
            }
        }

        /// <summary>
        /// A null model means the address text was not an absolute http or https URI. This is
        /// reported even when the proxy is off, so an empty address blocks saving in every case.
        /// </summary>
        private void ProxySettingsOKButton_Click(object sender, EventArgs e)
        {
            var proxySettings = BuildProxySettingsModelFromControlsInputs();

            if (proxySettings == null)
            {
                MessageBox.Show(CatalogueModuleResources.Translations.E_PROXY_ADDRESS_REQUIRED_DESC);
                return;
            }
            else
            {
                // Short-circuit evaluation skips the network test when the proxy is disabled. A
                // disabled proxy is therefore saved without any connection check.
                if ((proxySettings.UseProxyServer == false) || TestConnection(proxySettings))
                {
                    SaveProxySettings(proxySettings);
                    if (proxySettings.UseProxyServer)
                    {
                        MessageBox.Show(CatalogueModuleResources.Translations.L_PROXY_SETTINGS_TESTED_SUCCESSFULLY);
                    }
                    // Saving ends the whole application rather than just closing this form.
                    Application.Exit();
                }
                else
                {
                    MessageBox.Show(CatalogueModuleResources.Translations.L_PROXY_SETTINGS_TEST_FAILED);
                }
            }
        }

        private void ProxySettingsCancelButton_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }

        /// <summary>
        /// Unlike the OK button, this handler tests even when the proxy is off. In that case the
        /// check is a direct download without the entered proxy.
        /// </summary>
        private void TestSettingsLinkLabel_Click(object sender, EventArgs e)
        {
            var proxySettings = BuildProxySettingsModelFromControlsInputs();

            if (proxySettings == null)
            {
                MessageBox.Show(CatalogueModuleResources.Translations.E_PROXY_ADDRESS_REQUIRED_DESC);
                return;
            }

            if (TestConnection(proxySettings))
            {
                MessageBox.Show(CatalogueModuleResources.Translations.L_PROXY_SETTINGS_TESTED_SUCCESSFULLY);
            }
            else
            {
                MessageBox.Show(CatalogueModuleResources.Translations.L_PROXY_SETTINGS_TEST_FAILED);
            }
        }

        private ProxySettingsModel BuildProxySettingsModelFromControlsInputs()
        {
            ProxySettingsModel proxySettings = null;
            Uri proxyServerURI;
            if (Uri.TryCreate(ProxyServerAddressTextbox.Text, UriKind.Absolute, out proxyServerURI) && (proxyServerURI.Scheme == Uri.UriSchemeHttp || proxyServerURI.Scheme == Uri.UriSchemeHttps))
            {
                proxySettings = new ProxySettingsModel(proxyServerURI, UserNameTextbox.Text, UserPasswordTextbox.Text);
                proxySettings.UseProxyServer = UseProxyServerCheckbox.Checked;
                proxySettings.AuthenticationRequired = AuthenticationRequiredCheckbox.Checked;
            }

            return proxySettings;
        }

        /// <summary>
        /// Returns null if the selected folder does not exist or cannot be written to. The write
        /// check runs before the existence check, and a missing folder simply makes it return
        /// false.
        /// </summary>
        private InterfaceSettingsModel BuildInterfaceSettingsModelFromControlsInputs()
        {
            InterfaceSettingsModel interfaceSettings = null;

            var targetLocation = vkat500SettingPathFolderBrowser.SelectedPath;
            var targetExists = System.IO.Directory.Exists(targetLocation);
            var writeAccess = HasWriteAccessToFolder(targetLocation);
            if (targetExists)
            {
                if (writeAccess)
                {

                    interfaceSettings = new InterfaceSettingsModel();

                    interfaceSettings.ComSettings = new ComSettings();
                    interfaceSettings.ComSettings.TransferZeroValues = comTransferZeroValuesCheckbox.Checked;
                    interfaceSettings.ComSettings.AddNumbersToWorkDescriptionsForCartTransfer = comAddNumbersToWorkDescriptionsForCartTransferCheckbox.Checked;

                    interfaceSettings.VKAT500Settings = new VKAT500Settings();
                    interfaceSettings.VKAT500Settings.TransferZeroValues = vkat500TransferZeroValuesCheckbox.Checked;
                    interfaceSettings.VKAT500Settings.VCAT500Directory = vkat500SettingPathFolderBrowser.SelectedPath;
                    // If neither radio button is checked, Encoding keeps whatever default
                    // VKAT500Settings gives it.
                    if (this.vkat500Utf8RadioButton.Checked) interfaceSettings.VKAT500Settings.Encoding = VKAT500Encding.UTF8;
                    if (this.vkat500AnsiRadioButton.Checked) interfaceSettings.VKAT500Settings.Encoding = VKAT500Encding.ANSI;
                }
            }
            return interfaceSettings;
        }
        /// <summary>
        /// Any exception, such as a missing folder, denied access or a null path rejected by
        /// Path.Combine, yields false.
        /// </summary>
        private static bool HasWriteAccessToFolder(string folderPath)
        {
            try
            {
                // Creating a temporary file that is deleted on close fails if the folder is not writable.
                using (System.IO.File.Create(System.IO.Path.Combine(folderPath, System.IO.Path.GetRandomFileName()), 1, System.IO.FileOptions.DeleteOnClose)) { return true; }
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Each save or read builds a fresh manager, so the form keeps no manager state between
        /// calls.
        /// </summary>
        private void SaveProxySettings(ProxySettingsModel proxySettings)
        {
            var proxySettingsManager = this.CreateProxySettingsManager();
            proxySettingsManager.SaveProxySettings(proxySettings);
        }

        private void SaveInterfaceSettings(InterfaceSettingsModel interfaceSettingsModel)
        {
            var interfaceSettingsManager = this.CreateInterfaceSettingsManager();
            interfaceSettingsManager.SaveInterfaceSettings(interfaceSettingsModel);
        }

        private ProxySettingsModel ReadProxySettings()
        {
            var proxySettingsManager = this.CreateProxySettingsManager();
            return proxySettingsManager.GetProxySettings();
        }

        private InterfaceSettingsModel ReadInterfaceSettings()
        {
            var interfaceSettingsManager = this.CreateInterfaceSettingsManager();
            return interfaceSettingsManager.GetInterfaceSettings();
        }

        /// <summary>
        /// Both manager types are built from the same pair of collaborators: the XML
        /// user-preferences provider and the AES encryption provider.
        /// </summary>
        private IProxySettingsManager CreateProxySettingsManager()
        {
            var userPreferencesProvider = UserPreferencesProviderFactory.GetXmlUserPreferencesProvider();
            var encryptionProvider = AESEncryptionProviderFactory.GetAESEncryptionProvider();
            return new ProxySettingsManager(userPreferencesProvider, encryptionProvider);
        }

        private IInterfaceSettingsManager CreateInterfaceSettingsManager()
        {
            var userPreferencesProvider = UserPreferencesProviderFactory.GetXmlUserPreferencesProvider();
            var encryptionProvider = AESEncryptionProviderFactory.GetAESEncryptionProvider();
            return new InterfaceSettingsManager(userPreferencesProvider, encryptionProvider);
        }

        /// <summary>
        /// Success means the download returned a non-empty body. Any exception, such as an
        /// unreachable host, a rejected proxy or bad credentials, counts as failure. The call runs
        /// on the UI thread and blocks the form until it completes.
        /// </summary>
        private bool TestConnection(ProxySettingsModel proxySettings)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // With the proxy off, no proxy is assigned, so WebClient falls back to the
                    // system default proxy.
                    if (proxySettings.UseProxyServer)
                    {
                        WebProxy proxy = new WebProxy();
                        proxy.Address = proxySettings.BuildProxyServerURI();
                        if (proxySettings.AuthenticationRequired)
                        {
                            // Credentials are attached only when authentication is required.
                            // Otherwise the proxy is used without any credentials.
                            proxy.UseDefaultCredentials = false;
                            proxy.Credentials = new NetworkCredential(proxySettings.UserName, proxySettings.Password);
                        }
                        client.Proxy = proxy;
                    }

                    var response = client.DownloadString(_configuration.TestConnectionAddress);
                    return !string.IsNullOrEmpty(response);
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// The dialog opens at the current SelectedPath, which is either the stored folder or the
        /// default set in InitializeControls.
        /// </summary>
        private void vkat500SettingPathButton_Click(object sender, EventArgs e)
        {
            //show the browse window
            var result = vkat500SettingPathFolderBrowser.ShowDialog();
            // On cancel, SelectedPath and the text box stay unchanged.
            if (result == DialogResult.OK)
            {
                vkat500SettingPathTextBox.Text = vkat500SettingPathFolderBrowser.SelectedPath;
            }
        }

        private void InterfaceSettingsOKButton_Click(object sender, EventArgs e)
        {
            var interfaceSettings = this.BuildInterfaceSettingsModelFromControlsInputs();

            if (interfaceSettings == null)
            {
                // Shown when the selected folder is missing or not writable; nothing is saved and
                // the form stays open.
                MessageBox.Show(CatalogueModuleResources.Translations.E_INTERFACE_SETTINGS_VKAT500_PATH_ERROR);
                return;
            }
            else
            {
                this.SaveInterfaceSettings(interfaceSettings);
                // As with the proxy tab, saving exits the whole application.
                Application.Exit();
            }
        }

        private void InterfaceSettingsCancelButton_Click(object sender, EventArgs e)
        {
            // Exits without saving. Unsaved edits on the proxy tab are discarded as well.
            Application.Exit();
        }

        private string TargetLocation()
        {
            // Personal resolves to the user's Documents folder.
            string documentsFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            string TargetDir = System.IO.Path.Combine(documentsFolderPath, Properties.Settings.Default.VCAT500Subdirectory);
            //check whether the folder exists
            if (!System.IO.Directory.Exists(TargetDir))
            {
                // Any exception from CreateDirectory is not caught here. During construction it
                // would propagate out of the SettingsForm constructor.
                System.IO.Directory.CreateDirectory(TargetDir);
            }
            return TargetDir;
        }
    }
}
