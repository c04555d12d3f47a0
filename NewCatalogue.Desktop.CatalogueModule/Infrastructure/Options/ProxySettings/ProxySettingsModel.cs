/*
 * Holds proxy configuration as plain properties that round-trip through JSON, user name and
 * password included, and rebuilds the server address from its parts.
 */
using System;
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings
{
    public class ProxySettingsModel
    {
        public bool UseProxyServer { get; set; }
        public bool AuthenticationRequired { get; set; }
        public string ServerProtocolType { get; set; }
        public string ServerHost { get; set; }
        public string ServerPortNumber { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }

        public ProxySettingsModel()
        {
        }

        public ProxySettingsModel(Uri serverAddress)
        {
            ServerProtocolType = serverAddress.Scheme;
            ServerHost = serverAddress.Host;
            ServerPortNumber = serverAddress.Port.ToString();
        }

        public ProxySettingsModel(Uri serverAddress, string userName, string password)
        {
            ServerProtocolType = serverAddress.Scheme;
            ServerHost = serverAddress.Host;
            ServerPortNumber = serverAddress.Port.ToString();
            UserName = userName;
            Password = password;
        }

        public static string ToJson(ProxySettingsModel proxySettings)
        {
            return JsonConvert.SerializeObject(proxySettings);
        }

        public static ProxySettingsModel FromJson(string proxySettingsJson)
        {
            return JsonConvert.DeserializeObject<ProxySettingsModel>(proxySettingsJson);
        }

        public Uri BuildProxyServerURI()
        {
            return new Uri(this.ServerProtocolType + "://" + this.ServerHost + ":" + this.ServerPortNumber);
        }
    }
}
