/*
 * Plain data holder for a workshop's rates: work units per hour, the VAT rate, and one Price each
 * for electric, mechanic, body and paint work.
 */
using NewCatalogue.Desktop.Interfaces.DataStructures;

namespace NewCatalogue.Desktop.CatalogueModule.NCDataStructures
{
    public class WorkshopSettings
    {
        public int workUnitsPerHour;
        public decimal vatRate;

        public Price electricWorkPrice;
        public Price mechanicWorkPrice;
        public Price bodyWorkPrice;
        public Price paintWorkPrice;
    }
}
