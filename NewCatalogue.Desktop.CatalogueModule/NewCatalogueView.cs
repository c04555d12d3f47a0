/*
 * Hosts an EO.WebBrowser WebView in a WinForms user control whose behaviour is set by a
 * WebViewConfiguration. The static SetupEORuntime sets engine-wide defaults such as the cache path
 * and proxy. SetupWebView then wires the configuration's handlers, rules and optional debug window
 * onto the view, and LoadNewCatalogue starts navigation. Navigation and request events go to the
 * request processor, while response headers are counted and passed to eavesdroppers. While a
 * splash screen is shown, a timer polls the header-count flag and hides the splash once enough
 * responses have arrived.
 */
using EO.WebBrowser;
using LORLALIN.Extension;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace NewCatalogue.Desktop.CatalogueModule
{
    public class NewCatalogueView : UserControl
    {
        private SplashScreen.frmSplash _splashScreen;
        /// <summary>
        /// Incremented on every AfterReceiveHeaders event, subresources included, and reset to zero
        /// only by LoadNewCatalogue when a splash screen exists.
        /// </summary>
        private int _receivedHeadersCount;
        /// <summary>
        /// Set by the headers handler and read by the splash timer; only LoadNewCatalogue clears
        /// it, and only when a splash screen exists.
        /// </summary>
        private bool _urlLoadCompleted;
        private List<INCCommunicationEavesdropper> _eavesdroppers;
        private IUrlRule _urlRule;
        private IRequestProcessor _requestProcessor;
        /// <summary>
        /// Entries are matched as substrings of a popup's target URL in
        /// WebViewNewCatalogue_NewWindow.
        /// </summary>
        private List<string> _internalUrlsWhiteList;
        /// <summary>
        /// Kept so the debug window's "Load inital url" button can return to the last URL given to
        /// LoadNewCatalogue.
        /// </summary>
        private string _initialUrl;

        private IContainer components;
        private EO.WinForm.WebControl WebControlNewCatalogue;
        private WebView WebViewNewCatalogue;
        private Timer TimerHideSplashScreen;

        public NewCatalogueView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A null configuration returns at once and leaves the view unconfigured. Handlers are
        /// attached with +=, so calling this twice subscribes them twice and each event is then
        /// processed twice.
        /// </summary>
        public void SetupWebView(WebViewConfiguration configuration)
        {
            if (configuration == null)
            {
                return;
            }

            _internalUrlsWhiteList = configuration.InternalUrls;
            _eavesdroppers = configuration.Eavesdroppers;
            _urlRule = configuration.UrlRule;

            if (configuration.ResourceHandlersToRegister != null)
            {
                configuration.ResourceHandlersToRegister.ForEach(x => WebViewNewCatalogue.RegisterResourceHandler(x));
            }

            if (configuration.JavaScriptBridgeForCOM != null)
            {
                configuration.JavaScriptBridgeForCOM.RegisterWebView(WebViewNewCatalogue);
            }

            // The splash form exists only if it is created here, so LoadNewCatalogue shows a
            // splash only when this method ran first with ShowSplashScreen set.
            if (configuration.ShowSplashScreen)
            {
                _splashScreen = new SplashScreen.frmSplash();
            }

            WebViewNewCatalogue.BeforeNavigate += WebViewNewCatalogue_BeforeNavigate;
            WebViewNewCatalogue.BeforeRequestLoad += WebViewNewCatalogue_BeforeRequestLoad;
            WebViewNewCatalogue.LoadCompleted += WebViewNewCatalogue_LoadCompleted;
            _requestProcessor = configuration.RequestProcessor;

            // Opens a separate maximized window with reload buttons in a bottom panel and a fill
            // panel that hosts the browser's developer tools.
            if (configuration.DebugMode)
            {
                var debugForm = new Form
                {
                    WindowState = FormWindowState.Maximized,
                };
                var panel = new Panel();
                debugForm.Controls.Add(panel);
                panel.Dock = DockStyle.Bottom;
                var btnReload = new Button { Name = "btnReload", Text = "Reload" };
                btnReload.Click += (sender, e) => { WebViewNewCatalogue.Reload(); };
                btnReload.Left = 0;
                btnReload.Top = 20;
                panel.Controls.Add(btnReload);
                var btnForceReload = new Button { Name = "btnForceReload", Text = "Force reload" };
                btnForceReload.Click += (sender, e) => { WebViewNewCatalogue.Reload(true); };
                btnForceReload.Left = 100;
                btnForceReload.Top = 20;
                panel.Controls.Add(btnForceReload);
                var btnLoadInitialUrl = new Button { Name = "btnLoadInitialUrl", Text = "Load inital url" };
                btnLoadInitialUrl.Click += (sender, e) => { WebViewNewCatalogue.LoadUrl(_initialUrl); };
                btnLoadInitialUrl.Left = 200;
                btnLoadInitialUrl.Top = 20;
                panel.Controls.Add(btnLoadInitialUrl);
                var panelDevTools = new Panel();
                debugForm.Controls.Add(panelDevTools);
                panelDevTools.Dock = DockStyle.Fill;
                // Moving the fill panel to the front makes it dock last, so it takes only the
                // space the bottom panel leaves.
                panelDevTools.BringToFront();
                debugForm.Show();

                // Developer tools can be attached only once the view reports ready, so attaching
                // waits for IsReadyChanged.
                WebViewNewCatalogue.IsReadyChanged += (sender, e) =>
                {
                    if (WebViewNewCatalogue.IsReady)
                    {
                        WebViewNewCatalogue.ShowDevTools(panelDevTools.Handle);
                    }
                };
            }

            if (configuration.IgnoreCertificateErrors)
            {
                WebViewNewCatalogue.CertificateError += new
                    CertificateErrorHandler(WebViewNewCatalogue_CertificateError);
            }
        }

        /// <summary>
        /// The request processor sees every navigation first. If the URL rule matches, the
        /// navigation is cancelled and the rewritten URL is loaded instead; that load comes back
        /// through this handler, so the rule is checked against the new URL as well.
        /// </summary>
        private void WebViewNewCatalogue_BeforeNavigate(object sender, BeforeNavigateEventArgs e)
        {
            if (_requestProcessor != null)
            {
                _requestProcessor.OnBeforeNavigate(e.NewUrl);
            }

            if (_urlRule != null && _urlRule.Match(e.NewUrl))
            {
                e.Cancel = true;
                WebViewNewCatalogue.LoadUrl(_urlRule.Replace(e.NewUrl));
            }
        }

        private void WebViewNewCatalogue_BeforeRequestLoad(object sender, BeforeRequestLoadEventArgs e)
        {
            if (_requestProcessor != null)
            {
                _requestProcessor.OnBeforeRequestLoad(e.Request);
            }
        }

        private void WebViewNewCatalogue_LoadCompleted(object sender, LoadCompletedEventArgs e)
        {
            if (_requestProcessor != null)
            {
                _requestProcessor.OnLoadCompleted(e.Url, WebViewNewCatalogue);
            }
        }

        private void webViewNewCatalogue_IsReadyChanged(object sender, EventArgs e)
        {
        }


        /// <summary>
        /// Marks the load complete once the count exceeds Settings.Default.HeadersCount. With a
        /// setting of 3, the fourth response sets the flag. Every response is then passed to each
        /// eavesdropper in list order.
        /// </summary>
        private void webViewNewCatalogue_AfterReceiveHeaders(object sender, ResponseEventArgs e)
        {
            _receivedHeadersCount++;

            if (_receivedHeadersCount > Settings.Default.HeadersCount)
            {
                _urlLoadCompleted = true;
            }

            if (_eavesdroppers == null)
            {
                return;
            }

            foreach (var x in _eavesdroppers)
            {
                x.Process(e);
            }
        }

        private void WebViewNewCatalogue_CertificateError(object sender, CertificateErrorEventArgs e)
        {
            e.Continue();
        }

        /// <summary>
        /// A popup whose target URL contains no whitelist entry is not hosted. If it parses as an
        /// absolute http or https URL, it is handed to the system's default handler; any other
        /// target is dropped. An entry such as "catalogue" matches any target containing that text
        /// anywhere.
        /// </summary>
        private void WebViewNewCatalogue_NewWindow(object sender, NewWindowEventArgs e)
        {
            if (_internalUrlsWhiteList.Any(x => e.TargetUrl.Contains(x)) == false)
            {
                Uri targetUri;
                if (Uri.TryCreate(e.TargetUrl, UriKind.Absolute, out targetUri) &&
                    (targetUri.Scheme == Uri.UriSchemeHttp || targetUri.Scheme == Uri.UriSchemeHttps))
                {
                    // Process.Start can return null, for example when an already running process
                    // takes the URL; the null-conditional then passes a null name.
                    WindowHelper.BringProcessToFront(Process.Start(targetUri.AbsoluteUri)?.ProcessName);
                }

                return;
            }

            // Accepting the popup lets this code host the engine's new WebView in a maximized form
            // owned by the parent form.
            e.Accepted = true;
            var hostForm = new Form();
            hostForm.Text = Settings.Default.GetApplicationCaption();
            hostForm.Icon = Settings.Default.GetApplicationIcon();
            hostForm.WindowState = FormWindowState.Maximized;
            hostForm.Owner = ParentForm;
            var newWindowBrowser = new EO.WinForm.WebControl();
            hostForm.Controls.Add(newWindowBrowser);
            newWindowBrowser.Dock = DockStyle.Fill;
            newWindowBrowser.BringToFront();
            newWindowBrowser.WebView = e.WebView;
            // Closing the popup's view, for example from script, also closes its host form.
            newWindowBrowser.WebView.Closed += (sender1, e1) => { hostForm.Close(); };
            // Popups opened from this popup follow the same whitelist rule; the handler is removed
            // when the host form closes.
            newWindowBrowser.WebView.NewWindow += WebViewNewCatalogue_NewWindow;
            hostForm.Closing += (o, args) => { newWindowBrowser.WebView.NewWindow -= WebViewNewCatalogue_NewWindow; };
            hostForm.Show();
        }

        /// <summary>
        /// With a splash screen, the flag and counter are reset before the splash is shown and the
        /// 500 ms timer starts. Setting Url begins navigation in either case.
        /// </summary>
        public void LoadNewCatalogue(string url)
        {
            if (_splashScreen != null)
            {
                _urlLoadCompleted = false;
                _receivedHeadersCount = 0;
                _splashScreen.Show();
                TimerHideSplashScreen.Start();
            }

            _initialUrl = url;
            WebViewNewCatalogue.Url = _initialUrl;
        }

        /// <summary>
        /// Hides the splash on the first tick after the flag is set. The timer is not stopped here,
        /// so Hide repeats on every later tick.
        /// </summary>
        private void timerHideSplashScreen_Tick(object sender, EventArgs e)
        {
            if (_urlLoadCompleted)
            {
                _splashScreen.Hide();
            }
        }

        /// <summary>
        /// Static, so it changes the default options for every engine. A proxy is set only when
        /// settings are given and UseProxyServer is true. "https" in any letter case selects an
        /// HTTPS proxy; any other protocol value gives HTTP. Credentials are passed only when
        /// AuthenticationRequired is set, and the port string is converted with ToInt32.
        /// </summary>
        public static void SetupEORuntime(ProxySettingsModel proxySettings, string cachePath)
        {
            EO.WebBrowser.Runtime.DefaultEngineOptions.CachePath = cachePath;
            EO.Base.Runtime.EnableEOWP = true;
            EO.WebBrowser.Runtime.AddLicense("YOUR_EO_LICENSE_KEY");
            EO.WebBrowser.Runtime.AllowProprietaryMediaFormats();

            if (proxySettings != null && proxySettings.UseProxyServer)
            {
                var proxyType = EO.Base.ProxyType.HTTP;
                if (proxySettings.ServerProtocolType.ToLower() == "https")
                {
                    proxyType = EO.Base.ProxyType.HTTPS;
                }

                if (proxySettings.AuthenticationRequired)
                {
                    EO.WebBrowser.Runtime.DefaultEngineOptions.Proxy =
                        new EO.Base.ProxyInfo(proxyType, proxySettings.ServerHost,
                            proxySettings.ServerPortNumber.ToInt32(), proxySettings.UserName, proxySettings.Password);
                }
                else
                {
                    EO.WebBrowser.Runtime.DefaultEngineOptions.Proxy =
                        new EO.Base.ProxyInfo(proxyType, proxySettings.ServerHost,
                            proxySettings.ServerPortNumber.ToInt32());
                }
            }
        }

        /// <summary>
        /// Only the timer is registered in components. Forms created for popups or debugging are
        /// not disposed here.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new Container();
            WebControlNewCatalogue = new EO.WinForm.WebControl();
            WebViewNewCatalogue = new WebView();
            TimerHideSplashScreen = new Timer(components);
            SuspendLayout();

            WebControlNewCatalogue.BackColor = System.Drawing.Color.White;
            WebControlNewCatalogue.Dock = DockStyle.Fill;
            WebControlNewCatalogue.Location = new System.Drawing.Point(0, 0);
            WebControlNewCatalogue.Margin = new Padding(2);
            WebControlNewCatalogue.Name = "WebControlNewCatalogue";
            WebControlNewCatalogue.Size = new System.Drawing.Size(762, 578);
            WebControlNewCatalogue.TabIndex = 1;
            WebControlNewCatalogue.Text = "webControl1";
            WebControlNewCatalogue.WebView = WebViewNewCatalogue;

            WebViewNewCatalogue.AllowDropLoad = false;
            WebViewNewCatalogue.JSInitCode = "";
            WebViewNewCatalogue.ObjectForScripting = null;
            WebViewNewCatalogue.Url = "";
            WebViewNewCatalogue.IsReadyChanged += webViewNewCatalogue_IsReadyChanged;
            WebViewNewCatalogue.AfterReceiveHeaders += webViewNewCatalogue_AfterReceiveHeaders;
            WebViewNewCatalogue.NewWindow += WebViewNewCatalogue_NewWindow;

            TimerHideSplashScreen.Enabled = false;
            TimerHideSplashScreen.Interval = 500;
            TimerHideSplashScreen.Tick += timerHideSplashScreen_Tick;

            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(WebControlNewCatalogue);
            Name = "NewCatalogueView";
            Size = new System.Drawing.Size(762, 578);
            ResumeLayout(false);
        }

        /// <summary>
        /// Activates another process's window through User32, restoring it first if minimized.
        /// </summary>
        public static class WindowHelper
        {
            /// <summary>
            /// ShowWindow command that restores a minimized window to its earlier size and
            /// position.
            /// </summary>
            private const int SW_RESTORE = 9;
            [DllImport("User32.dll")]
            private static extern bool SetForegroundWindow(IntPtr handle);
            [DllImport("User32.dll")]
            private static extern bool ShowWindow(IntPtr handle, Int32 nCmdShow);
            [DllImport("User32.dll")]
            private static extern bool IsIconic(IntPtr handle);

            public static void BringProcessToFront(string processName)
            {
                // Processes without a main window are skipped. Among those with the same name, the
                // loop stops at the first window that SetForegroundWindow reports as activated.
                foreach (Process p in Process.GetProcessesByName(processName).Where(p => p.MainWindowHandle != IntPtr.Zero))
                {
                    if (BringProcessToFront(p))
                    {
                        return;
                    }
                }
            }

            private static bool BringProcessToFront(Process p)
            {
                IntPtr handle = p.MainWindowHandle;

                if (IsIconic(handle))
                {
                    ShowWindow(handle, SW_RESTORE);
                }

                return SetForegroundWindow(handle);
            }
        }
    }

    /// <summary>
    /// Only ResourceHandlersToRegister starts non-null; the other lists and objects are null and
    /// the flags false until set. SetupWebView keeps references to these lists rather than copies.
    /// </summary>
    public class WebViewConfiguration
    {
        public WebViewConfiguration()
        {
            ResourceHandlersToRegister = new List<ResourceHandler>();
        }

        public List<ResourceHandler> ResourceHandlersToRegister { get; set; }
        public IJavaScriptBridgeForCOM JavaScriptBridgeForCOM { get; set; }
        public bool DebugMode { get; set; }
        public bool ShowSplashScreen { get; set; }
        public bool IgnoreCertificateErrors { get; set; }
        public List<INCCommunicationEavesdropper> Eavesdroppers { get; set; }
        public IUrlRule UrlRule { get; set; }
        public IRequestProcessor RequestProcessor { get; set; }
        /// <summary>
        /// Matched as plain substrings against popup URLs.
        /// </summary>
        public List<string> InternalUrls { get; set; }
    }
}
