using NewCatalogue.Desktop.CatalogueModule.Properties;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options
{
    public class CatalogModuleExposedSettings
    {
        /// <summary>
        /// When exporting labour positions from NC to COM, should the hours and minutes to be set based on dividing the number of 
        /// work units with the labour conversion factor, or with the labour values per hour.
        /// </summary>
        public static bool ShouldCOMUseWorkUnitsForWorksPositionsExport()
        {
            return Settings.Default.ShouldCOMUseLabourValuesPerHourForLabourPositionsExport;
        }
    }
}
