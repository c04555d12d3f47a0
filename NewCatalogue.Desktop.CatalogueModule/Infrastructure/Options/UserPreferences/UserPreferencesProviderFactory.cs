/*
 * Builds a fresh XML preferences provider on every call. It reads the file path from the module
 * settings and gives the provider its own newly created file logger.
 */
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.Properties;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences
{
    public static class UserPreferencesProviderFactory
    {
        public static IUserPreferencesProvider GetXmlUserPreferencesProvider()
        {
            ILogger logger = LoggerFactory.CreateLogger();
            return new XmlUserPreferencesProvider(Settings.Default.GetUserPreferencesPath(), logger);
        }
    }
}
