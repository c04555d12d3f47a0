/*
 * Manages cache folders under the temp directory, nested by hosting application name and then
 * browser version, with one subfolder per published version.
 * GetCacheFolderForCurrentlyPublishedVersion names the current subfolder. DeleteOldCacheFolders
 * removes every other subfolder of that global folder. EnsureGlobalCacheFolderExists has to run
 * first, because enumerating a missing folder throws.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.NCPublishedVersion
{
    public class NCFilesCacheManager
    {
        private string _publishedNCVersion;
        private string _hostingApplicationName;
        private string _eoBrowserVersion;

        public NCFilesCacheManager(string hostingApplicationName, string eoBrowserVersion, string publishedNCVersion)
        {
            _hostingApplicationName = hostingApplicationName;
            _eoBrowserVersion = eoBrowserVersion;
            _publishedNCVersion = publishedNCVersion;
        }

        public string GetCacheFolderForCurrentlyPublishedVersion()
        {
            string version;
            // An empty version or the unreplaced "#{ApplicationVersion}#" token maps to the folder
            // name Default.
            if (string.IsNullOrEmpty(_publishedNCVersion) || _publishedNCVersion == "#{ApplicationVersion}#")
            {
                version = "Default";
            }
            else
            {
                char[] invalidFileNameChars = Path.GetInvalidFileNameChars();
                // Splitting on invalid file name characters and joining with nothing deletes them,
                // so "1.2/3" becomes "1.23".
                version = string.Join("", _publishedNCVersion.Split(invalidFileNameChars));
            }
            return Path.Combine(GetGlobalCacheFolder(), version);
        }

        public void EnsureGlobalCacheFolderExists()
        {
            string globalCacheFolder = GetGlobalCacheFolder();
            if (!Directory.Exists(globalCacheFolder))
            {
                Directory.CreateDirectory(globalCacheFolder);
            }
        }

        public void DeleteOldCacheFolders()
        {
            string globalCacheFolder = GetGlobalCacheFolder();
            string currentNCVersionCacheFolder = GetCacheFolderForCurrentlyPublishedVersion();
            List<string> cacheFoldersToBeDeleted = Directory.EnumerateDirectories(globalCacheFolder).ToList();
            // Removal is by exact string comparison. If the current folder does not exist yet,
            // nothing is kept and every subfolder is deleted recursively. Files lying directly in
            // the global folder are left alone.
            cacheFoldersToBeDeleted.Remove(currentNCVersionCacheFolder);
            cacheFoldersToBeDeleted.ForEach((x) => Directory.Delete(x, true));
        }

        private string GetGlobalCacheFolder()
        {
            return Path.Combine(Path.GetTempPath(), _hostingApplicationName, _eoBrowserVersion);
        }
    }
}
