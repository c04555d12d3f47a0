/*
 * Contract for a string-keyed store of user preferences, read or written either as a whole
 * dictionary or one name at a time.
 */
using System.Collections.Generic;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences
{
    public interface IUserPreferencesProvider
    {
        Dictionary<string, string> GetUserPreferences();
        void SaveUserPreferences(Dictionary<string, string> userPreferences);
        string GetSinglePreferenceValue(string name);
        void SaveSingleUserPreference(string name, string value);
    }

    /// <summary>
    /// Callers key preferences by the member's name through ToString, so renaming a member orphans
    /// values already stored.
    /// </summary>
    public enum UserPreferencesNames
    {
        UserCredentials = 1,
        ProxySettings = 2,
        InterfaceSettings = 3
    }
}
