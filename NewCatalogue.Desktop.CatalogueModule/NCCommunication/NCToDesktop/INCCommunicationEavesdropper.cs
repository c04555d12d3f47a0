/*
 * Contract for inspecting browser responses that are passed in as ResponseEventArgs.
 */
using EO.WebBrowser;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop
{
    public interface INCCommunicationEavesdropper
    {
        void Process(ResponseEventArgs e);
    }

}
