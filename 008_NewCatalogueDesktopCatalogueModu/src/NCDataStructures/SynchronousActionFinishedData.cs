using NewCatalogue.Desktop.Interfaces.DataStructures;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.Types;

namespace NewCatalogue.Desktop.CatalogueModule.NCDataStructures
{
    public class SynchronousActionFinishedData
    {
        public string synchronizationKey;
    }
}
