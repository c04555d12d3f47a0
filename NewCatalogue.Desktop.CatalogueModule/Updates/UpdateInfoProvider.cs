using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using System;
using System.Net;
using System.Net.Security;
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.CatalogueModule.Updates
{

    /// <summary>
    /// This class provides the update information through <see cref="GetUpdateConfig"/>.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This class does not provide caching of the results of <see cref="GetUpdateConfig"/>. 
    /// If the information is required repeatedly, the class consumer likely should use its own
    /// caching techqniues.
    /// </para>
    /// </remarks>
    public class UpdateInfoProvider
    {
        //Should the information provided via the Update Config file online ever need to be exceeded by more elaborate mechanisms
        //please note that the Version Checker is only interested in an instance of UpdateConfig. This instance could of course
        //have additional information or just source its information from a different place
        private UpdateConfig _updateConfig = null;

        #region Private Fields
        /// <summary>
        /// Provides the URL to the remote location of the update config json 
        /// document (remote) or file (dev) defined within the 
        /// Properties.Settings[NewCatalogue.Desktop.CatalogueModule.Properties.Settings].UpdateConfig property
        /// </summary>
        /// <remarks>
        /// <para>
        /// <i> http://localhost/NewCatalogue.Desktop.Web/UpdateConfig/UpdateConfig.json (dev) </i>
        /// </para>
        /// <para>
        /// Implementation artifact:  must be set from constructor argument, else defaults to value above. This default is consumed by a test
        /// harness and therefore must not be changed. Given the value above, do not use this in place of the Properties.Settings mentioned above
        /// in any context other than the aforementioned test harness.
        /// </para>
        /// </remarks>
        private string _versionFileUrl = @"http://localhost/NewCatalogue.Desktop.Web/UpdateConfig/UpdateConfig.json";
        #endregion

        #region Constructors
        /// <summary>
        /// Ctor
        /// </summary>
        /// <param name="versionFileUrl"> the URL to the update configuration document</param>
        /// <param name="proxySettings">    the information on the proxy settings </param>
        /// <param name="ignoreCertificateErrors"> dictates whether or not the certificate provided via the Update Config URL should be validated </param>
        public UpdateInfoProvider(string versionFileUrl, ProxySettingsModel proxySettings, bool ignoreCertificateErrors)
        {
            _versionFileUrl = versionFileUrl;
            _proxySettings = proxySettings;

            if (ignoreCertificateErrors)
            {
                Uri versionFileUri;
                string updateHost = Uri.TryCreate(versionFileUrl, UriKind.Absolute, out versionFileUri) ? versionFileUri.Host : null;

                ServicePointManager.ServerCertificateValidationCallback = (sender, cert, chain, sslPolicyErrors) =>
                {
                    if (sslPolicyErrors == SslPolicyErrors.None)
                    {
                        return true;
                    }

                    var webRequest = sender as HttpWebRequest;
                    return updateHost != null
                        && webRequest != null
                        && string.Equals(webRequest.RequestUri.Host, updateHost, StringComparison.OrdinalIgnoreCase);
                };
            }
        }
        #endregion

        #region Private Properties 

        /// <summary>
        /// The proxy settings use to connect to the Web
        /// </summary>
        private ProxySettingsModel _proxySettings;
        #endregion

        #region Public methods
        /// <summary>
        /// Gets an update config instance as defined through the json at the <see cref="_versionFileUrl"/> location
        /// </summary>
        public UpdateConfig GetUpdateConfig()
        {
            if (_updateConfig == null)
            {
                using (WebClient client = new WebClient())
                {
                    if (_proxySettings != null && _proxySettings.UseProxyServer)
                    {
                        WebProxy webProxy = new WebProxy();
                        webProxy.Address = _proxySettings.BuildProxyServerURI();

                        if (_proxySettings.AuthenticationRequired)
                        {
                            webProxy.UseDefaultCredentials = false;
                            webProxy.Credentials = new NetworkCredential(_proxySettings.UserName, _proxySettings.Password);
                        }
                        client.Proxy = webProxy;
                    }

                    string json = client.DownloadString(_versionFileUrl);
                    _updateConfig = (UpdateConfig)JsonConvert.DeserializeObject(json, typeof(UpdateConfig));
                }
            }

            return _updateConfig;
        }

        /// <summary>
        /// Factory for <see cref="UpdateInfoProvider"/>
        /// </summary>
        /// <returns></returns>
        public static UpdateInfoProvider UpdateProviderFactory()
        {
            ILogger logger = LoggerFactory.CreateLogger();

            //create the options provider 
            XmlUserPreferencesProvider prefProvider = new XmlUserPreferencesProvider(Settings.Default.GetUserPreferencesPath(), logger);
            IEncryptionProvider encryptionProvider = AESEncryptionProviderFactory.GetAESEncryptionProvider();
            ProxySettingsModel proxySettingsModel = ((IProxySettingsManager)new ProxySettingsManager(prefProvider, encryptionProvider)).GetProxySettings();

            //settings
            string versionFileUrl = Settings.Default.UpdateConfig;
            bool ignoreCertificateErrors = Settings.Default.IgnoreCertificateErrors;

            UpdateInfoProvider provider = new UpdateInfoProvider(versionFileUrl, proxySettingsModel, ignoreCertificateErrors);

            return provider;
        }
        #endregion
    }
}
