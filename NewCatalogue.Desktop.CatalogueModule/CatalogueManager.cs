using LORLALIN.Extension;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InternalUrlsWhitelist;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.NCPublishedVersion;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC;
using NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop;
using NewCatalogue.Desktop.CatalogueModule.NCDataStructures;
using NewCatalogue.Desktop.CatalogueModule.NCDataStructures.Mappers;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using NewCatalogue.Desktop.CatalogueModule.Updates;
using NewCatalogue.Desktop.CatalogueModule.UserInterface;
using NewCatalogue.Desktop.Interfaces;
using NewCatalogue.Desktop.Interfaces.DataStructures;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace NewCatalogue.Desktop.CatalogueModule
{
    /// <summary>
    /// The catalogue manager that the COM component creates: it hosts the catalogue in a
    /// COMMainForm, passes the workshop program's calls to the page through NG7BridgeForCOM and
    /// answers with what the page reports through its routes and its workshop settings.
    /// </summary>
    public class CatalogueManager : ICatalogueManager
    {
        private readonly ILogger _logger;
        private readonly NG7BridgeForCOM _javaScriptBridge = new NG7BridgeForCOM();
        private readonly VehiclesMapper _vehiclesMapper = new VehiclesMapper();
        private readonly IUserPreferencesProvider _userPreferencesProvider;
        private COMMainForm _mainForm;
        private WorkshopSettings _workshopSettings;
        private bool _pageReady;

        public event EventHandler ApplicationStarted;
        public event EventHandler ApplicationClosed;
        public event ProcessContentTakenOverEventHandlerDelegate ProcessContentTakenOver;

        public CatalogueManager(ILogger logger)
        {
            _logger = logger;
            _userPreferencesProvider = new XmlUserPreferencesProvider(Settings.Default.GetUserPreferencesPath(), logger);
        }

        public int LabourValuesPerHour()
        {
            return _workshopSettings?.workUnitsPerHour ?? 0;
        }

        public int TaxValue()
        {
            return (int)(_workshopSettings?.vatRate ?? 0);
        }

        /// <summary>
        /// The workshop's prices under the kinds of work that COMDataMapper maps.
        /// </summary>
        public List<KindOfWorkSettings> KindOfWork()
        {
            var result = new List<KindOfWorkSettings>();
            if (_workshopSettings == null)
            {
                return result;
            }
            var prices = new Dictionary<string, Price>
            {
                { "Electronics", _workshopSettings.electricWorkPrice },
                { "Mechanics", _workshopSettings.mechanicWorkPrice },
                { "Body", _workshopSettings.bodyWorkPrice },
                { "Paint", _workshopSettings.paintWorkPrice }
            };
            result.AddRange(prices.Where(x => x.Value != null)
                .Select(x => new KindOfWorkSettings { KindOfWork = x.Key, Price = x.Value.Amount, Currency = x.Value.Currency }));
            return result;
        }

        public void SetInterfaceData(InterfaceData data)
        {
            _javaScriptBridge.CreateCart();
            _javaScriptBridge.SetInterfaceData(data);
        }

        public void SetExtendedInterfaceData(InterfaceData data, ExtendedParameters extendedParameters)
        {
            _javaScriptBridge.CreateOrActivateCart(extendedParameters.externalCartId, data);
        }

        public void SetKBA(string KBA)
        {
            _javaScriptBridge.SetCountrySpecificNumber(KBA);
        }

        public void SetKtypNr(int KTypNr)
        {
            _javaScriptBridge.SetType(new SetTypeData { typeId = _vehiclesMapper.GenerateNewCatalogueId(KTypNr, false), isPassengerVehicle = true });
        }

        public void SetNtypNr(int NTypNr)
        {
            _javaScriptBridge.SetType(new SetTypeData { typeId = _vehiclesMapper.GenerateNewCatalogueId(NTypNr, true), isPassengerVehicle = false });
        }

        public void SetATNatcode(string Natcode)
        {
            _javaScriptBridge.SetCountrySpecificNumber(Natcode);
        }

        public void SetCHTyp(string CHTyp)
        {
            _javaScriptBridge.SetCountrySpecificNumber(CHTyp);
        }

        public void SetButtonText(string Name)
        {
            _javaScriptBridge.SetTakeOverButtonText(Name);
        }

        public void SetButtonVisibility(bool visible)
        {
            _javaScriptBridge.SetTakeOverButtonVisibility(visible);
        }

        public void StartKatalogKTypNr(string sKTypNr)
        {
            SetKtypNr(sKTypNr.ToInt32());
            StartApplication();
        }

        /// <summary>
        /// The first start checks the version (as COM) and loads the catalogue; every start shows it.
        /// The loaded page reports itself ready only once, so a later start is announced here.
        /// </summary>
        public void StartApplication()
        {
            if (_mainForm == null)
            {
                try
                {
                    if (!new VersionChecker(_logger, true).VerifyVersion(UpdateInfoProvider.UpdateProviderFactory().GetUpdateConfig()))
                    {
                        return;
                    }
                }
                catch (WebException exception)
                {
                    _logger.LogException("GetUpdateConfig", exception);
                    new MessageDisplayer().DisplayInternetConnectionProblemMessage();
                    return;
                }
                _mainForm = CreateMainForm();
            }
            _mainForm.Show();
            if (_pageReady)
            {
                ApplicationStarted?.Invoke(this, EventArgs.Empty);
            }
        }

        public void CloseApplication()
        {
            _mainForm?.Hide();
        }

        /// <summary>
        /// Sets the view up as DesktopMainForm sets its own, with the COM routes and the bridge.
        /// </summary>
        private COMMainForm CreateMainForm()
        {
            var form = new COMMainForm
            {
                Text = Settings.Default.GetApplicationCaption(),
                Icon = Settings.Default.GetApplicationIcon()
            };
            form.VisibleChanged += (sender, e) =>
            {
                if (!form.Visible)
                {
                    ApplicationClosed?.Invoke(this, EventArgs.Empty);
                }
            };

            IEncryptionProvider encryptionProvider = AESEncryptionProviderFactory.GetAESEncryptionProvider();
            var proxySettings = new ProxySettingsManager(_userPreferencesProvider, encryptionProvider).GetProxySettings();
            var publishedVersion = new NCPublishedVersionProvider(_logger).GetNCPublishedVersion(Settings.Default.PublishedVersionCheckUrl.TrimEnd('\\'));
            var cacheFolderManager = new NCFilesCacheManager(Settings.Default.ApplicationCaption, "eo.webbrowser.cache.20.0.81.0", publishedVersion);
            cacheFolderManager.EnsureGlobalCacheFolderExists();
            NewCatalogueView.SetupEORuntime(proxySettings, cacheFolderManager.GetCacheFolderForCurrentlyPublishedVersion());
            if (Settings.Default.DeleteOldCacheFoldersOnStartup)
            {
                cacheFolderManager.DeleteOldCacheFolders();
            }

            var defaultInternalWhitelist = JsonConvert.DeserializeObject<List<string>>(Settings.Default.DefaultInternalUrlsWhiteList);
            var configuration = new WebViewConfiguration
            {
                InternalUrls = new InternalUrlsWhitelistProvider(_logger).GetInternalUrlsWhitelist(Settings.Default.InternalUrlsWhitelistUrl, defaultInternalWhitelist),
                JavaScriptBridgeForCOM = _javaScriptBridge,
                ResourceHandlersToRegister = new List<EO.WebBrowser.ResourceHandler>
                {
                    new DmsApiInterceptor("StoreInstantiated", StoreInstantiatedHandler, RouteExceptionHandler),
                    new DmsApiInterceptor<ProcessContent>("TransferCart", TransferCartHandler, RouteExceptionHandler),
                    new DmsApiInterceptor<SynchronousActionFinishedData>("SynchronousActionFinished", SynchronousActionFinishedHandler, RouteExceptionHandler)
                },
                Eavesdroppers = new List<INCCommunicationEavesdropper>
                {
                    new NCCommunicationEavesdropper<WorkshopSettings>(new List<RequestRuleMatcher> { new RequestRuleMatcher("WorkshopSettings") }, x => _workshopSettings = x)
                },
                DebugMode = Settings.Default.DebugMode,
                IgnoreCertificateErrors = Settings.Default.IgnoreCertificateErrors,
                ShowSplashScreen = Settings.Default.ShowSplashScreen
            };
            if (Settings.Default.ApplyAdditionalStartupRequestProcessing)
            {
                configuration.UrlRule = new DesktopApplicationModeUrlRule(DesktopApplicationMode.com);
            }

            var view = form.GetNewCatalogueView();
            view.SetupWebView(configuration);
            view.LoadNewCatalogue(Settings.Default.StartupUrl.TrimEnd('\\'));
            return form;
        }

        private void StoreInstantiatedHandler()
        {
            _javaScriptBridge.SetComInitialRoute();
            _javaScriptBridge.OnApplicationStarted();
            _pageReady = true;
            ApplicationStarted?.Invoke(this, EventArgs.Empty);
        }

        private void TransferCartHandler(ProcessContent processContent)
        {
            var comSettings = new InterfaceSettingsManager(_userPreferencesProvider, AESEncryptionProviderFactory.GetAESEncryptionProvider()).GetInterfaceSettings().ComSettings;
            ProcessContentTakenOver?.Invoke(this, new ProcessContentTakenOverEventArgs(processContent, comSettings.TransferZeroValues, comSettings.AddNumbersToWorkDescriptionsForCartTransfer));
        }

        private void SynchronousActionFinishedHandler(SynchronousActionFinishedData data)
        {
            _javaScriptBridge.OnSynchronousMethodFinished(data.synchronizationKey);
        }

        /// <summary>
        /// The workshop program has no window of ours to show a message in: a failing route is logged.
        /// </summary>
        private void RouteExceptionHandler(string interceptedRoute, Exception exception)
        {
            _logger.LogException(interceptedRoute, exception);
        }
    }
}
