/*
 * Contract for a URL rule that tests an input and rewrites it.
 */
namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public interface IUrlRule
    {
        bool Match(string input);
        string Replace(string input);
    }
}
