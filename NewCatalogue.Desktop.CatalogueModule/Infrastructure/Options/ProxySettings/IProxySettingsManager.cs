/*
 * Contract for loading the proxy settings and saving them back as one ProxySettingsModel.
 */
namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings
{
    public interface IProxySettingsManager
    {
        ProxySettingsModel GetProxySettings();

        void SaveProxySettings(ProxySettingsModel proxySettings);
    }
}
