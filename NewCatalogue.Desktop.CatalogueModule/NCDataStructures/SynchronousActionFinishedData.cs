/*
 * Plain data holder carrying one public string key, null until assigned.
 */
using NewCatalogue.Desktop.Interfaces.DataStructures;

namespace NewCatalogue.Desktop.CatalogueModule.NCDataStructures
{
    public class SynchronousActionFinishedData
    {
        public string synchronizationKey;
    }
}
