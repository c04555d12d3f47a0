/*
 * Downloads a JSON array of URL strings from a given address and falls back to a caller-supplied
 * default list when the download or parsing fails. Any exception is logged through the injected
 * logger and swallowed. Callers therefore get the defaults back on failure instead of an
 * exception.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Net;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InternalUrlsWhitelist
{
    public class InternalUrlsWhitelistProvider
    {
        #region Initialization

        private ILogger _logger;
        public InternalUrlsWhitelistProvider(ILogger logger)
        {
            _logger = logger;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// On failure the same default list instance is returned, not a copy, so a caller that
        /// changes the result also changes its own defaults.
        /// </summary>
        public List<string> GetInternalUrlsWhitelist(string internalUrlsWhitelistUrl, List<string> defaultInternalUrlsWhiteList)
        {
            List<string> internalUrlsWhitelist = defaultInternalUrlsWhiteList;
            try
            {
                // Download JSON file with DeserializeObject of Newtonsoft
                internalUrlsWhitelist = JsonConvert.DeserializeObject<List<string>>(DownloadInternalUrlsWhitelistContent(internalUrlsWhitelistUrl));
            }
            catch (Exception ex)
            {
                _logger.LogException("GetInternalUrlsWhitelist", ex);
            }
            // An empty body or the JSON literal null deserialises to null without throwing: the
            // defaults stay.
            return internalUrlsWhitelist ?? defaultInternalUrlsWhiteList;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Each call creates and disposes its own WebClient, and DownloadString blocks until the
        /// whole response body has been read.
        /// </summary>
        private string DownloadInternalUrlsWhitelistContent(string internalUrlsWhitelistUrl)
        {
            using (var webClient = new WebClient())
            {
                return webClient.DownloadString(internalUrlsWhitelistUrl);
            }
        }

        #endregion
    }
}
