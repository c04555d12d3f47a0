/*
 * Sends commands to the page loaded in an EO WebView by posting messages to its window. Each
 * public method wraps its payload in a WindowMessageData and passes the JSON of that object to
 * window.postMessage. Cart operations go through the synchronizer under the single key
 * CartRelatedOperation, so after start they run one at a time in call order, advancing only when
 * OnSynchronousMethodFinished is called with that key. The take-over button settings are only held
 * until start, and the two initial route methods post at once. RegisterWebView must be called
 * before anything posts.
 */
using System.Collections.Generic;
using System.Linq;
using EO.WebBrowser;
using Newtonsoft.Json;
using NewCatalogue.Desktop.Interfaces.DataStructures;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public class NG7BridgeForCOM : IJavaScriptBridgeForCOM
    {
        private WebView _webView;

        private JavaScriptCallsSynchronizer _synchronizer;

        public NG7BridgeForCOM()
        {
            _synchronizer = new JavaScriptCallsSynchronizer();
        }

        public void RegisterWebView(WebView webView)
        {
            _webView = webView;
        }
        
        /// <summary>
        /// Evaluates the given expression to get a script function, then calls it with the window
        /// as this and two arguments: the JSON text of data and the target origin "*". For
        /// WindowMessageData the text looks like
        /// {"messageType":"createCart","messageData":"","messageSource":"DmsCom"}, so the page
        /// receives a string, not an object.
        /// </summary>
        private object ExecuteJavaScriptFunction(string functionDescription, object data)
        {
            JSObject window = _webView.GetDOMWindow();
            JSFunction scriptToBeExecutedFunction = (JSFunction)_webView.EvalScript(functionDescription);
            var serializedValue = JsonConvert.SerializeObject(data);
            return scriptToBeExecutedFunction.Invoke(window, new List<object>() { serializedValue, "*"}.ToArray());
        }

        public void OnApplicationStarted()
        {
            _synchronizer.OnApplicationStarted();
        }

        public void OnSynchronousMethodFinished(string synchronizationKey)
        {
            _synchronizer.OnSynchronousMethodFinished(synchronizationKey);
        }

        public void SetType(SetTypeData setTypeData)
        {
            _synchronizer.RegisterSynchronousMethodCall("CartRelatedOperation", () =>
            {
                var data = new WindowMessageData() { messageType = "setType", messageData = setTypeData };
                // When the view cannot evaluate script the message is dropped, yet the call still
                // counts as running, so the queue advances only after OnSynchronousMethodFinished.
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }

        public void SetCountrySpecificNumber(string countrySpecificNumber)
        {
            _synchronizer.RegisterSynchronousMethodCall("CartRelatedOperation", () =>
            {
                var data = new WindowMessageData() { messageType = "setCountrySpecificNumber", messageData = countrySpecificNumber };
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }

        /// <summary>
        /// Button changes are not ordered against cart operations. Before start they wait in the
        /// asynchronous list; after start they post at once.
        /// </summary>
        public void SetTakeOverButtonText(string buttonText)
        {
            _synchronizer.RegisterAsynchronousMethodCall(() =>
            {
                var data = new WindowMessageData() { messageType = "setTakeOverButtonText", messageData = buttonText };
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }

        public void SetTakeOverButtonVisibility(bool isButtonVisible)
        {
            _synchronizer.RegisterAsynchronousMethodCall(() =>
            {
                var data = new WindowMessageData() { messageType = "setTakeOverButtonVisibility", messageData = isButtonVisible };
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }

        public void SetInterfaceData(InterfaceData interfaceData)
        {
            _synchronizer.RegisterSynchronousMethodCall("CartRelatedOperation", () =>
            {
                var data = new WindowMessageData() { messageType = "setInterfaceData", messageData = interfaceData };
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }

        public void CreateCart()
        {
            _synchronizer.RegisterSynchronousMethodCall("CartRelatedOperation", () =>
            {
                var data = new WindowMessageData() { messageType = "createCart", messageData = "" };
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }

        public void SetComInitialRoute()
        {
            // Posted immediately, even before start, with source GeneralDms. If script evaluation
            // is unavailable, the message is simply not sent.
            var data = new WindowMessageData() { messageSource = "GeneralDms", messageType = "setComInitialRoute", messageData = "" };
            if (_webView.CanEvalScript)
            {
                ExecuteJavaScriptFunction("window.postMessage", data);
            }
        }

        public void SetDesktopEditionInitialRoute()
        {
            var data = new WindowMessageData() { messageSource = "GeneralDms", messageType = "setDesktopEditionInitialRoute", messageData = "" };
            if (_webView.CanEvalScript)
            {
                ExecuteJavaScriptFunction("window.postMessage", data);
            }
        }

        public void CreateOrActivateCart(string externalCartId, InterfaceData interfaceData)
        {
            _synchronizer.RegisterSynchronousMethodCall("CartRelatedOperation", () =>
            {
                // The anonymous object serializes as {"externalCartId":...,"interfaceData":...}
                // inside messageData.
                var messageData = new {externalCartId = externalCartId, interfaceData = interfaceData};
                var data = new WindowMessageData() { messageType = "createOrActivateCart", messageData = messageData };
                if (_webView.CanEvalScript)
                {
                    ExecuteJavaScriptFunction("window.postMessage", data);
                }
            });
        }
    }

    public class WindowMessageData
    {
        public string messageType;
        public object messageData;
        /// <summary>
        /// Every message defaults to the source DmsCom; only the initial route messages override
        /// it.
        /// </summary>
        public string messageSource = "DmsCom";
    }
}
