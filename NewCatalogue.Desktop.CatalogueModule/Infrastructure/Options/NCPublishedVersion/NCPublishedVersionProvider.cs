/*
 * Downloads the raw text at a version-check address and returns it unparsed as the published
 * version. Failures are logged and turn into an empty string, so callers must treat an empty
 * result as unknown rather than as a real version.
 */
using System;
using System.Net;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.NCPublishedVersion
{
    public class NCPublishedVersionProvider
    {
        #region Initialization

        private ILogger _logger;
        public NCPublishedVersionProvider(ILogger logger)
        {
            _logger = logger;
        }

        #endregion

        #region Public Methods

        public string GetNCPublishedVersion(string publishedVersionCheckUrl)
        {
            // This empty string stays the result whenever the download throws, and a successful
            // download of an empty file looks exactly the same.
            string ncPublishedVersion = "";
            try
            {
                ncPublishedVersion = DownloadAppVersionFile(publishedVersionCheckUrl);
            }
            catch (Exception ex)
            {
                _logger.LogException("GetNCPublishedVersion", ex);
            }
            return ncPublishedVersion;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// A fresh WebClient is used per call, and the body is returned as-is, including any
        /// surrounding whitespace or trailing newline.
        /// </summary>
        private string DownloadAppVersionFile(string publishedVersionCheckUrl)
        {
            using (var webClient = new WebClient())
            {
                return webClient.DownloadString(publishedVersionCheckUrl);
            }
        }

        #endregion
    }
}
