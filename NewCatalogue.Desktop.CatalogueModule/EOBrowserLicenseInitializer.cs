using EO.WebBrowser;

namespace NewCatalogue.Desktop.CatalogueModule
{
    /// <summary>
    /// Registers the EO.WebBrowser license with the EO runtime.
    /// </summary>
    public class EOBrowserLicenseInitializer
    {
        /// <summary>
        /// Adds license to EO Runtime.
        /// </summary>
        public static void InitializeLicense()
        {
            // Must run before any EO browser is created.
            Runtime.AddLicense("YOUR_EO_WEBBROWSER_LICENSE_KEY");
        }
    }
}
