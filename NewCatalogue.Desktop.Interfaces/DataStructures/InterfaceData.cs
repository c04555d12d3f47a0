/*
 * Gathers customer and vehicle values in public fields with no JSON attributes; most are strings,
 * so mileage, dates and capacity go unchecked here.
 */
namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class InterfaceData
    {
        public string customerNumber;
        public string customerDisplayName;
        public string customerPhoneNumber;
        public string vehicleMileage;
        public string vehicleManufacturerName;
        public string vehicleModelName;
        public string vehicleTypeName;
        public string vehicleRegistrationNumber;
        public string vehicleCHType;
        public int vehicleTypeId;
        /// <summary>
        /// Each ...Specified flag sits beside the value it is named after, but this type never
        /// links them: callers must set both, since an unset int reads as 0.
        /// </summary>
        public bool vehicleTypeSpecified;
        public string vehicleATNatcode;
        public bool vehicleATNatcodeSpecified;
        public string vehicleRegistrationDate;
        public string vehicleEngineCapacity;
        public bool vehicleEngineCapacitySpecified;
        public string vehicleKBANr;
        public int vehicleKW;
        public bool vehicleKWSpecified;
        public string vehicleModelDate;
        public string vehicleMotorCode;
        public int vehicleHP;
        public bool vehicleHPSpecified;
        public string vehicleVIN;
    }
}
