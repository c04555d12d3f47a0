using System;
using System.Reflection;
using System.Windows.Forms;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;


namespace NewCatalogue.Desktop.CatalogueModule.Updates
{
    /// <summary>
    /// Entity Providing Version Check IO
    /// </summary>
    public class VersionChecker
    {
        #region Fields
        /// <summary>
        /// The retrieved application assembly version from the assembly file
        /// </summary>
        private readonly Version _applicationVersion;

        /// <summary>
        /// Whether the module was started as COM
        /// </summary>
        private readonly bool _startedAsCom;

        /// <summary>
        /// The logger
        /// </summary>
        private readonly ILogger _logger;
        #endregion 


        /// <summary>
        /// Gets the product version
        /// </summary>
        /// <returns>Version String</returns>
        private string GetProductVersion()
        {
            Assembly executingAssembly = Assembly.GetExecutingAssembly();
            var customAttribute =
                   (AssemblyFileVersionAttribute)Attribute.GetCustomAttribute(executingAssembly, typeof(AssemblyFileVersionAttribute), false);

            return customAttribute.Version;
        }

        /// <summary>
        /// Ctor
        /// </summary>
        public VersionChecker(ILogger logger, bool startedAsCom)
        {
            _startedAsCom = startedAsCom;
            _logger = logger;
            _applicationVersion = new Version(GetProductVersion());
        }

        private UpdateAvailibility? GetUpdateStatus(UpdateConfig updateConfig)
        {
            Version minimumSupportedVersion = new Version(updateConfig.MinimumSupportedVersion);
            Version latestVersion = new Version(updateConfig.LatestVersion);

            if (minimumSupportedVersion.CompareTo(_applicationVersion) > 0)
            {
                return UpdateAvailibility.MandatoryUpdateAvailable;
            }
            else
            {
                if (latestVersion.CompareTo(_applicationVersion) > 0)
                {
                    return UpdateAvailibility.OptionalUpdateAvailable;
                }
            }
            return null;
        }

        /// <summary>
        /// A provided version config will be compared to the maximum supported version
        /// and limit the program flow as necessary
        /// </summary>
        /// <returns> 
        /// If no update is required  - true 
        /// If the flow needs to be interrupted - false 
        /// </returns>
        public bool VerifyVersion(UpdateConfig updateConfig)
        {
            var updateStatus = GetUpdateStatus(updateConfig);

            if (updateStatus == null)
            {
                return true;
            }
            else
            {

                UpdateForm updateForm = new UpdateForm(_logger, updateConfig, (UpdateAvailibility)updateStatus, _startedAsCom);

                DialogResult result = updateForm.ShowDialog();
                if (result == DialogResult.Yes)
                {
                    return false;
                }
                if (result == DialogResult.No)
                {
                    return true;
                }
                throw new ArgumentOutOfRangeException("Update Form must close using either Yes or No");
            }
        }
    }
}
