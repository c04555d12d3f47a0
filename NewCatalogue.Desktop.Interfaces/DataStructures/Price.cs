/*
 * An amount plus a currency string; Amount isn't nullable, so a missing JSON amount reads as 0.
 */
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class Price
    {
        [JsonProperty("amount")]
        public decimal Amount { get; set; }

        [JsonProperty("currency")]
        public string Currency { get; set; }
    }
}
