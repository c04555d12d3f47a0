/*
 * Holds a type id and a passenger-vehicle flag in public fields.
 */
namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class SetTypeData
    {
        public int typeId;
        public bool isPassengerVehicle;
    }
}
