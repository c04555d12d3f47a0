using Newtonsoft.Json;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    /// <summary>
    /// Login data for the catalogue; the password is held and serialised as plain string text.
    /// </summary>
    public class UserCredentials
    {
        /// <summary>
        /// Kundennummer
        /// </summary>
        [JsonProperty("customerNumber")]
        public string CustomerNumber { get; set; }

        /// <summary>
        /// Benutzername
        /// </summary>
        [JsonProperty("userName")]
        public string UserName { get; set; }

        /// <summary>
        /// Password des Benutzers
        /// </summary>
        [JsonProperty("password")]
        public string Password { get; set; }
    }
}
