/*
 * Keeps user preferences as name and value pairs in one XML file of the form <settings><setting
 * name="..." value="..."/></settings>. Nothing is cached: every read loads and parses the whole
 * file, and every single-value save loads the file, changes one entry and rewrites the whole file.
 * Load and save failures are logged rather than thrown. Each load also records whether the file
 * exists but could not be opened, and SaveSingleUserPreference checks that flag so it does not
 * overwrite settings it could not read.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences
{
    public class XmlUserPreferencesProvider : IUserPreferencesProvider
    {
        private string _userPreferencesPath;
        private ILogger _logger;
        /// <summary>
        /// Set by each load. It is true only when the most recent load hit an IOException or
        /// UnauthorizedAccessException, whichever method triggered that load.
        /// </summary>
        private bool _fileUnreadable;

        public XmlUserPreferencesProvider(string userPreferencesPath, ILogger logger)
        {
            _userPreferencesPath = userPreferencesPath;
            _logger = logger;
        }

        public string GetSinglePreferenceValue(string name)
        {
            Dictionary<string, string> preferences = GetUserPreferences();
            // A missing name gives an empty string, not null, so callers cannot tell an absent
            // entry from one saved as empty.
            if (preferences.Keys.Contains(name))
            {
                return preferences[name];
            }

            return "";
        }

        public Dictionary<string, string> GetUserPreferences()
        {
            var allUserPreferences = LoadLocalSettingsFromFile(_userPreferencesPath);
            // Two settings with the same name in the file make ToDictionary throw
            // ArgumentException. A setting without a name attribute throws ArgumentNullException.
            // Neither is caught here.
            return allUserPreferences.ToDictionary((x) => x.Name, (y) => y.Value);
        }

        public void SaveSingleUserPreference(string name, string value)
        {
            // This load also refreshes _fileUnreadable, which the check below depends on, so the
            // read must come before the check.
            Dictionary<string, string> userPreferences = GetUserPreferences();
            if (_fileUnreadable)
            {
                _logger.LogMessage("UserPreferences not saved, its file could not be read: " + _userPreferencesPath);
                return;
            }
            if (userPreferences.Keys.Contains(name))
            {
                userPreferences[name] = value;
            }
            else
            {
                userPreferences.Add(name, value);
            }

            SaveUserPreferences(userPreferences);
        }

        public void SaveUserPreferences(Dictionary<string, string> userPreferences)
        {
            XmlSettingsContainer settingsContainer = new XmlSettingsContainer();
            // The whole file is rebuilt from the dictionary, so any entry missing from it is
            // dropped. Unlike SaveSingleUserPreference, this method does not consult
            // _fileUnreadable.
            settingsContainer.AddRange(userPreferences.Keys.Select((key) => new XmlSetting() { Name = key, Value = userPreferences[key] }));
            SaveLocalSettingsToFile(settingsContainer, _userPreferencesPath);
        }

        private XmlSettingsContainer LoadLocalSettingsFromFile(string localSettingsFile)
        {
            XmlSettingsContainer localSettings = new XmlSettingsContainer();
            // Cleared at the start so that an earlier failure does not block later saves once the
            // file reads again.
            _fileUnreadable = false;

            // A file that does not exist yields an empty container and is not treated as
            // unreadable.
            if (File.Exists(localSettingsFile))
            {
                try
                {
                    using (FileStream fileStream = File.OpenRead(localSettingsFile))
                    {
                        using (XmlTextReader xmlTextReader = new XmlTextReader(fileStream))
                        {
                            //This prevents the exception "Multiple declarations of namespace prefix "" on attribute"
                            xmlTextReader.Normalization = false;
                            // DTDs are refused and no resolver is set, so the reader follows no
                            // external references while parsing.
                            xmlTextReader.DtdProcessing = DtdProcessing.Prohibit;
                            xmlTextReader.XmlResolver = null;

                            XmlSerializerNamespaces emptyNamepsaces = new XmlSerializerNamespaces();
                            emptyNamepsaces.Add(string.Empty, string.Empty);

                            // The empty default namespace matches the root declared with Namespace
                            // = "" on XmlSettingsContainer.
                            XmlSerializer xmlSerializer = new XmlSerializer(typeof(XmlSettingsContainer), "");
                            localSettings = (XmlSettingsContainer)xmlSerializer.Deserialize(xmlTextReader);
                        }
                    }
                }
                catch (Exception exception)
                {
                    // A file that is there but could not be read (locked, no access) holds settings
                    // that a save of the empty set would lose; one that is no settings XML is replaced.
                    _fileUnreadable = exception is IOException || exception is UnauthorizedAccessException;
                    _logger.LogMessage("Unable to access UserPreferences file: " + localSettingsFile);
                    _logger.LogException(nameof(LoadLocalSettingsFromFile), exception);
                }
            }
            return localSettings;
        }

        private void SaveLocalSettingsToFile(XmlSettingsContainer userPreferences, string localSettingsFile)
        {
            try
            {
                // Creates the parent folder on first save. File.Create then replaces any existing
                // content of the file.
                string directoryPath = Path.GetDirectoryName(localSettingsFile);
                if (!Directory.Exists(directoryPath))
                {
                    Directory.CreateDirectory(directoryPath);
                }

                using (FileStream fileStream = File.Create(localSettingsFile))
                {
                    using (XmlTextWriter xmlTextWriter = new XmlTextWriter(fileStream, Encoding.UTF8))
                    {
                        XmlSerializerNamespaces emptyNamepsaces = new XmlSerializerNamespaces();
                        emptyNamepsaces.Add(string.Empty, string.Empty);

                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(XmlSettingsContainer));
                        // The empty namespace list keeps the serializer from adding its default
                        // xsi and xsd namespace declarations to the root.
                        xmlSerializer.Serialize(xmlTextWriter, userPreferences, emptyNamepsaces);
                    }
                }
            }
            catch (Exception exception)
            {
                // Save errors are logged and swallowed, so callers get no signal that the file was
                // not written.
                _logger.LogMessage("Unable to save UserPreferences file: " + localSettingsFile);
                _logger.LogException(nameof(SaveLocalSettingsToFile), exception);
            }
        }
    }

    /// <summary>
    /// Each entry becomes one setting element whose name and value are attributes. For the
    /// credentials and proxy entries, the value is encrypted text.
    /// </summary>
    [XmlType("setting")]
    public class XmlSetting
    {
        private string mName;
        private string mValue;

        [XmlAttribute("name")]
        public string Name
        {
            get { return mName; }
            set { mName = value; }
        }

        [XmlAttribute("value")]
        public string Value
        {
            get { return mValue; }
            set { mValue = value; }
        }
    }

    /// <summary>
    /// The list itself is the root element settings with no namespace, and its items are written as
    /// setting elements.
    /// </summary>
    [XmlRoot(ElementName = "settings", Namespace = "")]
    public class XmlSettingsContainer : List<XmlSetting>
    {

    }
}
