namespace NewCatalogue.Desktop.CatalogueModule
{
    /// <summary>
    /// Plain settings holder with no validation; every property stays null or false until a caller
    /// sets it.
    /// </summary>
    public class SettingsFormConfiguration
    {
        /// <summary>
        /// Caption of host application window
        /// </summary>
        public string ApplicationCaption { get; set; }

        /// <summary>
        /// Path to host application icon
        /// </summary>
        public string ApplicationIcon { get; set; }

        /// <summary>
        /// True if certificate error should not be thrown, false otherwise
        /// </summary>
        public bool IgnoreCertificateErrors { get; set; }

        /// <summary>
        /// The URL to retrieve from the new catalogue service for testing the connection.
        /// </summary>
        public string TestConnectionAddress { get; set; }
    }
}
