/*
 * Hosts the catalogue web page in a window and wires it to local services. The logger constructor
 * reads the application settings and builds the credential, interface, proxy, cache and whitelist
 * pieces. It then calls the browser runtime setup with the current cache folder, configures the
 * web view and finally loads the startup URL. Four intercepted routes connect the page to local
 * code: a cart transfer goes to the VCAT500 exporter, and credential reads and saves go to the
 * user credentials manager. A failing route is reported in a message box shown through the form's
 * thread.
 */
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Authentication;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InternalUrlsWhitelist;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.NCPublishedVersion;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using NewCatalogue.Desktop.CatalogueModule.VCAT500;
using NewCatalogue.Desktop.Interfaces.DataStructures;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace NewCatalogue.Desktop.CatalogueModule
{
    public class DesktopMainForm : Form
    {
        /// <summary>
        /// Built from the interface settings and the log file path; it receives every cart that
        /// arrives through the TransferCart route.
        /// </summary>
        private VCAT500Exporter _vcat500Exporter;
        /// <summary>
        /// Shared by the login credentials request processor and by the get and save credential
        /// route handlers, so all of them see the same stored credentials.
        /// </summary>
        private IUserCredentialsManager _userCredentialsManager;
        private IJavaScriptBridgeForCOM _javaScriptBridge;
        
        public DesktopMainForm()
        {
        }

        public DesktopMainForm(ILogger logger)
        {
            // Creates newCatalogueView; SetupWebView and LoadNewCatalogue below use that field, so
            // this call has to come first.
            InitializeComponent();

            //applying settings
            string publishedVersionCheckUrl = Properties.Settings.Default.PublishedVersionCheckUrl.TrimEnd("\\".ToCharArray());
            string startupUrl = Properties.Settings.Default.StartupUrl.TrimEnd("\\".ToCharArray());
            Text = Properties.Settings.Default.GetApplicationCaption();
            Icon = Properties.Settings.Default.GetApplicationIcon();

            //loading encrypted preferences
            IUserPreferencesProvider userPreferencesProvider = new XmlUserPreferencesProvider(Properties.Settings.Default.GetUserPreferencesPath(), logger);

            //user credentials
            _userCredentialsManager = new UserCredentialsManager(new AESEncryptionProvider("YOUR_USER_CREDENTIALS_AES_KEY"),
                userPreferencesProvider, logger);

            //AESEncryptionProvider
            IEncryptionProvider encryptionProvider = AESEncryptionProviderFactory.GetAESEncryptionProvider();


            // get interface settings 
            InterfaceSettingsModel interfaceSettings = new InterfaceSettingsManager(userPreferencesProvider, encryptionProvider).GetInterfaceSettings();
                
            // VCAT500 exporter
            _vcat500Exporter = new VCAT500Exporter(interfaceSettings, Properties.Settings.Default.LogFilePath);   

            //proxy settings 
            var proxySettings = new ProxySettingsManager(userPreferencesProvider, encryptionProvider).GetProxySettings();
            
            //get either the cache path at the catalogue as last seen or overwrite it with the published one
            //the desktop app should not be pointed to some intermediate published version after the release happened - it would seem
            //that everything works, but the patcher would not send the updated files to the user
            //so, proper chain of frequent desktop version update and the relation to the NC version should be ensured
            var publishedVersionProvider = new NCPublishedVersionProvider(logger);
            // The version read here goes to the cache manager together with the caption, so the
            // cache folder chosen below follows the published catalogue version.
            var lastSeenNCPublishedVersion = publishedVersionProvider.GetNCPublishedVersion(publishedVersionCheckUrl);

            var cacheFolderManager = new NCFilesCacheManager(Properties.Settings.Default.ApplicationCaption, 
                "eo.webbrowser.cache.20.0.81.0", lastSeenNCPublishedVersion);

            //make sure cache folders for each desktop version are created and the one for current version exists
            cacheFolderManager.EnsureGlobalCacheFolderExists();
            // This folder is handed straight to SetupEORuntime, so the browser caches into the
            // folder for the published version.
            var currentVersionCacheFolder = cacheFolderManager.GetCacheFolderForCurrentlyPublishedVersion();

            //browser setup
            NewCatalogueView.SetupEORuntime(proxySettings, currentVersionCacheFolder);

            //delete out of date cache folders if applicable
            if (Properties.Settings.Default.DeleteOldCacheFoldersOnStartup)
            {
                // Runs only when DeleteOldCacheFoldersOnStartup is set, and only after the runtime
                // has already been pointed at the current folder.
                cacheFolderManager.DeleteOldCacheFolders();
            }

            //create the bridge for NG7
            _javaScriptBridge = new NG7BridgeForCOM();

            //load the URLs to open without URL interception from the web
            var internalUrlsWhitelistProvider = new InternalUrlsWhitelistProvider(logger);
            var whiteListUrl = Properties.Settings.Default.InternalUrlsWhitelistUrl;
            // The setting holds a JSON array of strings; malformed JSON makes Newtonsoft throw
            // here, which aborts the constructor before the page loads.
            List<string> defaultInternalWhitelist = JsonConvert.DeserializeObject<List<string>>(Properties.Settings.Default.DefaultInternalUrlsWhiteList);

            // Each interceptor pairs a route name with a handler and RouteExceptionHandler. The
            // generic variants carry a typed payload from the page, and the output variant sends
            // the saved credentials back to it.
            var webViewConfiguration = new WebViewConfiguration
            {
                InternalUrls = internalUrlsWhitelistProvider.GetInternalUrlsWhitelist(whiteListUrl, defaultInternalWhitelist),
                JavaScriptBridgeForCOM = _javaScriptBridge,
                ResourceHandlersToRegister = new List<EO.WebBrowser.ResourceHandler>
                {
                    new DmsApiInterceptor("StoreInstantiated", StoreInstantiatedHandler, RouteExceptionHandler),
                    new DmsApiInterceptor<ProcessContent>("TransferCart", TransferCartHandler, RouteExceptionHandler),
                    new DmsApiOutputInterceptor<UserCredentials>("GetSavedUserCredentials", GetSavedUserCredentialsHandler, RouteExceptionHandler),
                    new DmsApiInterceptor<UserCredentials>("SaveUserCredentials", SaveUserCredentialsHandler, RouteExceptionHandler)
                },
                DebugMode = Properties.Settings.Default.DebugMode,
                IgnoreCertificateErrors = Properties.Settings.Default.IgnoreCertificateErrors,
                ShowSplashScreen = Properties.Settings.Default.ShowSplashScreen
            };

            // The URL rule and the login request processor are set only when this setting is true;
            // otherwise these two properties keep whatever WebViewConfiguration gives them by
            // default.
            if (Properties.Settings.Default.ApplyAdditionalStartupRequestProcessing)
            {
                webViewConfiguration.UrlRule = new DesktopApplicationModeUrlRule(DesktopApplicationMode.desktopEdition);
                webViewConfiguration.RequestProcessor = new BraranixLoginCredentialsProcessor(startupUrl, _userCredentialsManager);
            }

            // The configuration is applied before LoadNewCatalogue is called, so the interceptors,
            // whitelist and rules are set when the startup URL is requested.
            newCatalogueView.SetupWebView(webViewConfiguration);

            //Load NewCatalogue from the web
            newCatalogueView.LoadNewCatalogue(startupUrl);
        }
        
        private string TargetLocation()
        {
            // Combines the user's Personal folder with VCAT500Subdirectory; CreateDirectory also
            // creates any missing parent folders.
            string targetDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Properties.Settings.Default.VCAT500Subdirectory);
            if (!Directory.Exists(targetDir))
            {
                Directory.CreateDirectory(targetDir);
            }
            return targetDir;
        }

        private void StoreInstantiatedHandler()
        {
            //nothing to do here
        }

        private void TransferCartHandler(ProcessContent processContent)
        {
            // Passes the ProcessContent received from the TransferCart route to the exporter
            // unchanged.
            _vcat500Exporter.Export(processContent);
        }

        private UserCredentials GetSavedUserCredentialsHandler()
        {
            // Supplies the value that the GetSavedUserCredentials output interceptor returns to
            // the page.
            return _userCredentialsManager.GetSavedCredentials();
        }

        private void SaveUserCredentialsHandler(UserCredentials userCredentials)
        {
            _userCredentialsManager.SaveCredentials(userCredentials);
        }
        
        private void MainForm_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Receives the name of the failed route and the exception; only the route name is shown to
        /// the user, through the resource template, not the exception text.
        /// </summary>
        private void RouteExceptionHandler(string interceptedRoute, Exception exception)
        {
            string caption = Properties.Settings.Default.ApplicationCaption;
            string message = string.Format(Properties.Resources.COMFunctionErrorTemplate, interceptedRoute);

            // Invoke runs the message box on the thread that owns the form and blocks until that
            // delegate has finished, so a handler running on another thread can report safely.
            Invoke((Action)(() => { MessageBox.Show(message, caption); }));
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(DesktopMainForm));
            this.newCatalogueView = new NewCatalogueView();
            this.SuspendLayout();
            // 
            // newCatalogueView
            // 
            this.newCatalogueView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.newCatalogueView.Location = new System.Drawing.Point(0, 0);
            this.newCatalogueView.Name = "newCatalogueView";
            this.newCatalogueView.Size = new System.Drawing.Size(986, 456);
            this.newCatalogueView.TabIndex = 0;
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(986, 456);
            this.Controls.Add(this.newCatalogueView);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(2);
            this.Name = "DesktopMainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.ResumeLayout(false);
        }

        #endregion

        /// <summary>
        /// The docked view created in InitializeComponent; the constructor configures and loads it.
        /// </summary>
        private NewCatalogueView newCatalogueView;

        #endregion
    }
}
