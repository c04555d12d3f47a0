/*
 * Distinguishes the com and desktopEdition modes of the desktop application.
 */
namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public enum DesktopApplicationMode
    {
        com = 1,
        desktopEdition = 2
    }
}
