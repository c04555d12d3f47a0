/*
 * Contract for hooks run around browser navigation: before navigating, before each request loads,
 * and once loading has completed.
 */
using EO.WebBrowser;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public interface IRequestProcessor
    {
        void OnBeforeNavigate(string url);
        void OnBeforeRequestLoad(Request request);
        void OnLoadCompleted(string url, WebView webView);
    }
}
