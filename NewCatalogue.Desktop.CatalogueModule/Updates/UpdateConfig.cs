namespace NewCatalogue.Desktop.CatalogueModule.Updates
{
    /// <summary>
    /// Class to hold the deserialized json config
    /// </summary>
    /// <remarks> Not that this cannot be declared as record since deserialization is done via reflection (q.v. json and UpdateInfoProvider)</remarks>
    public class UpdateConfig
    {
        /// <summary>
        /// The minimum version the version checker requires in order to operate correctly
        /// </summary>
        public string MinimumSupportedVersion { get; set; }

        /// <summary>
        /// The latest online version
        /// </summary>
        public string LatestVersion { get; set; }

        /// <summary>
        /// Message displayed to the user (CatalogueModule is running in COM)
        /// </summary>
        public string COMOptionalUpdateMessage { get; set; }

        /// <summary>
        /// Message displayed to the user (CatalogueModule is running in COM)
        /// </summary>
        public string COMMandatoryUpdateMessage { get; set; }

        /// <summary>
        /// Message displayed to the user (CatalogueModule is running through Desktop)
        /// </summary>
        public string DesktopOptionalUpdateMessage { get; set; }

        /// <summary>
        /// Message displayed to the user (CatalogueModule is running through Desktop)
        /// </summary>
        public string DesktopMandatoryUpdateMessage { get; set; }

        public string DownloadMessage { get; set; }

        public string DownloadErrorMessage { get; set; }

        public string DownloadUrl { get; set; }
    }
}
