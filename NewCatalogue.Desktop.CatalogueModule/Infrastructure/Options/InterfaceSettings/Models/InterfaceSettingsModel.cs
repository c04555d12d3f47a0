/*
 * Holds the interface settings model and its JSON round-trip through Newtonsoft.Json, with nested
 * settings for the COM and VKAT500 interfaces.
 */
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models
{
    public class InterfaceSettingsModel
    {
        public ComSettings ComSettings { get; set; }
        public VKAT500Settings VKAT500Settings { get; set; }

        /// <summary>
        /// The JSON literal null yields null here, while malformed JSON throws, and
        /// GetInterfaceSettings does not catch that exception.
        /// </summary>
        public static InterfaceSettingsModel FromJson(string interfaceSettingsJson)
        {
            return JsonConvert.DeserializeObject<InterfaceSettingsModel>(interfaceSettingsJson);
        }

        public static string ToJson(InterfaceSettingsModel interfaceSettings)
        {
            return JsonConvert.SerializeObject(interfaceSettings);
        }
    }

    public class ComSettings
    {
        public bool TransferZeroValues { get; set; }
        public bool AddNumbersToWorkDescriptionsForCartTransfer { get; set; }
    }

    public class VKAT500Settings
    { 
        public bool TransferZeroValues { get; set; }
        public string VCAT500Directory { get; set; }
        public VKAT500Encding Encoding { get; set; }
    }

    /// <summary>
    /// Newtonsoft writes enums as integers by default, so changing these numeric values changes how
    /// saved settings are read back.
    /// </summary>
    public enum VKAT500Encding
    {
        UTF8 = 0,
        ANSI = 1
    }
}
