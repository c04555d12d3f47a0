namespace NewCatalogue.Desktop.CatalogueModule.Updates
{
    /// <summary>
    /// Represents the type of update availability.
    /// </summary>
    public enum UpdateAvailibility
    {
        /// <summary>
        /// An optional update is available.
        /// </summary>
        OptionalUpdateAvailable = 0,

        /// <summary>
        /// A mandatory update is available.
        /// </summary>
        MandatoryUpdateAvailable = 1
    }
}
