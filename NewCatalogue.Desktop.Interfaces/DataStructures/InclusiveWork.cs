/*
 * Describes a work listed in WorkPosition.InclusiveWorks; Quantity and OriginalQuantity are
 * separate objects, and nothing here keeps them in step.
 */
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class InclusiveWork
    {
        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("workNumber")]
        public string WorkNumber { get; set; }

        [JsonProperty("quantity")]
        public Quantity Quantity { get; set; }

        [JsonProperty("originalQuantity")]
        public Quantity OriginalQuantity { get; set; }
    }
}
