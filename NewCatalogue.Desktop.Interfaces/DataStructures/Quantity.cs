/*
 * An amount with its unit string; a missing amount reads as 0.
 */
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class Quantity
    {
        [JsonProperty("amount")]
        public decimal Amount { get; set; }

        [JsonProperty("unit")]
        public string Unit { get; set; }
    }
}
