/*
 * Describes one work line in JSON form, with nested InclusiveWork entries and separate Quantity
 * and Price pairs for the work itself and for its hourly figures.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class WorkPosition
    {
        [JsonProperty("workNumber")]
        public string WorkNumber { get; set; }

        [JsonProperty("typeId")]
        public int? TypeId { get; set; }

        [JsonProperty("designation")]
        public string Designation { get; set; }

        /// <summary>
        /// Stays null when the JSON omits it, since the property has no initializer.
        /// </summary>
        [JsonProperty("inclusiveWorks")]
        public List<InclusiveWork> InclusiveWorks { get; set; }

        [JsonProperty("qualifierName")]
        public string QualifierName { get; set; }

        [JsonProperty("remark")]
        public string Remark { get; set; }

        [JsonProperty("quantity")]
        public Quantity Quantity { get; set; }

        [JsonProperty("salesPrice")]
        public Price SalesPrice { get; set; }

        /// <summary>
        /// Kept apart from Quantity and SalesPrice; nothing in this type derives one pair from the
        /// other.
        /// </summary>
        [JsonProperty("hourlyQuantity")]
        public Quantity HourlyQuantity { get; set; }

        [JsonProperty("hourlySalesPrice")]
        public Price HourlySalesPrice { get; set; }

        [JsonProperty("discount")]
        public decimal? Discount { get; set; }

        [JsonProperty("taxRate")]
        public decimal? TaxRate { get; set; }

        /// <summary>
        /// WorkType and State are free strings; no allowed values are enforced here.
        /// </summary>
        [JsonProperty("workType")]
        public string WorkType { get; set; }

        [JsonProperty("state")]
        public string State { get; set; }
    }
}
