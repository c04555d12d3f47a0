using System;
using System.Drawing;
using System.IO;

namespace NewCatalogue.Desktop.CatalogueModule.Properties
{
    public sealed partial class Settings
    {
        public string GetApplicationCaption()
        {
            return ApplicationCaption;
        }

        public Icon GetApplicationIcon()
        {
            return GetIcon(ApplicationIcon);
        }

        /// <summary>
        /// Loads an icon file; a relative path is taken from the folder of this module, so it also
        /// holds when a host program loads the module.
        /// </summary>
        public Icon GetIcon(string iconPath)
        {
            return new Icon(Path.Combine(Path.GetDirectoryName(typeof(Settings).Assembly.Location), iconPath));
        }

        /// <summary>
        /// The user's preferences file in the application's folder of the user's local application data.
        /// </summary>
        public string GetUserPreferencesPath()
        {
            return Path.Combine(GetUserApplicationFolder(), "UserPreferences.xml");
        }

        /// <summary>
        /// LogFilePath when it is set, else log.txt in the user's application folder, which is created.
        /// </summary>
        public string GetLogFileLocation()
        {
            if (!string.IsNullOrEmpty(LogFilePath))
            {
                return LogFilePath;
            }
            return Path.Combine(Directory.CreateDirectory(GetUserApplicationFolder()).FullName, "log.txt");
        }

        private string GetUserApplicationFolder()
        {
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), ApplicationCaption);
        }
    }
}
