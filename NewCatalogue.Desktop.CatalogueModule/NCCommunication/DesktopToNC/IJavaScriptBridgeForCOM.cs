/*
 * Contract for driving the web catalogue from the desktop side through a registered WebView. It
 * covers creating or activating carts, pushing interface and type data, configuring the take-over
 * button, choosing the initial route for the com or desktop-edition mode, and signalling that the
 * application has started or that a synchronous call keyed by its synchronisation key has
 * finished.
 */
using EO.WebBrowser;
using NewCatalogue.Desktop.Interfaces.DataStructures;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public interface IJavaScriptBridgeForCOM
    {
        void CreateOrActivateCart(string externalCartId, InterfaceData interfaceData);
        void CreateCart();
        void RegisterWebView(WebView webView);
        void SetCountrySpecificNumber(string countrySpecificNumber);
        void SetInterfaceData(InterfaceData interfaceData);
        void SetTakeOverButtonText(string buttonText);
        void SetTakeOverButtonVisibility(bool isButtonVisible);
        void SetType(SetTypeData setTypeData);
        void SetComInitialRoute();
        void SetDesktopEditionInitialRoute();
        void OnApplicationStarted();
        void OnSynchronousMethodFinished(string synchronizationKey);
    }
}
