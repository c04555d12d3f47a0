/*
 * Moves linkage ids between two number spaces: truck ids are offset by 1000000000 and other ids
 * are kept as is; for example, truck 42 maps to 1000000042, and GenerateTecdocId turns that back
 * into 42.
 */
namespace NewCatalogue.Desktop.CatalogueModule.NCDataStructures.Mappers
{
    public class VehiclesMapper
    {
        public int GenerateNewCatalogueId(int tecdocLinkageId, bool isTruck)
        {
            var headerByStart = (isTruck == true) ? 1000000000 : 0;
            var generatedId = headerByStart + tecdocLinkageId;

            return generatedId;
        }

        public int GenerateTecdocId(int newCatalogId)
        {
            if (IsIdOfTruck(newCatalogId))
            {
                return newCatalogId - 1000000000;
            }
            return newCatalogId;
        }

        public bool IsIdOfTruck(int newCatalogId)
        {
            return (newCatalogId > 1000000000) ? true : false;
        }

    }
}
