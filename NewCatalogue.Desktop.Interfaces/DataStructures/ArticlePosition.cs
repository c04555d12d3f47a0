/*
 * Holds one article line as Newtonsoft.Json reads and writes it, with each property bound to the
 * camelCase JSON name in its attribute; the quantity and both prices are nested Quantity and Price
 * objects.
 */
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class ArticlePosition
    {
        [JsonProperty("articleNumber")]
        public string ArticleNumber { get; set; }

        [JsonProperty("supplierId")]
        public string SupplierId { get; set; }

        [JsonProperty("manufacturerName")]
        public string ManufacturerName { get; set; }

        [JsonProperty("designation")]
        public string Designation { get; set; }

        /// <summary>
        /// Nullable, like Discount, TaxRate and IsRemanufacturedPart, so an absent or null JSON
        /// value stays null instead of becoming 0 or false.
        /// </summary>
        [JsonProperty("typeId")]
        public int? TypeId { get; set; }

        [JsonProperty("quantity")]
        public Quantity Quantity { get; set; }

        [JsonProperty("salesPrice")]
        public Price SalesPrice { get; set; }

        [JsonProperty("purchasePrice")]
        public Price PurchasePrice { get; set; }

        [JsonProperty("discount")]
        public decimal? Discount { get; set; }

        [JsonProperty("taxRate")]
        public decimal? TaxRate { get; set; }

        [JsonProperty("isRemanufacturedPart")]
        public bool? IsRemanufacturedPart { get; set; }
    }
}
