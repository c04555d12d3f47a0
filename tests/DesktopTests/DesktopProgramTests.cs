using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using EO.WebBrowser;
using NewCatalogue.Desktop.CatalogueModule;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.UserPreferences;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using NewCatalogue.Desktop.CatalogueModule.Updates;
using Xunit;

namespace DesktopTests
{
    /// <summary>
    /// The desktop program's jobs, through DesktopMainForm as the Shell creates it; the page is
    /// played through the browser stand-in, the catalogue server by CatalogueServer.
    /// </summary>
    public class DesktopProgramTests
    {
        /// <summary>
        /// Touching Instance starts the listener once for the whole process; its Overrides and
        /// Requested carry over between tests.
        /// </summary>
        private static readonly CatalogueServer Server = CatalogueServer.Instance;
        private readonly ILogger _logger = LoggerFactory.CreateLogger();

        /// <summary>
        /// Finds only fields declared on the runtime type itself, not private fields of base
        /// classes; an unknown name makes GetField return null, and the cast call then throws
        /// NullReferenceException.
        /// </summary>
        private static T Field<T>(object owner, string name) =>
            (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);

        /// <summary>
        /// Two private hops: the form's newCatalogueView field, then that view's
        /// WebViewNewCatalogue field.
        /// </summary>
        public static WebView ViewOf(Form form) =>
            Field<WebView>(Field<NewCatalogueView>(form, "newCatalogueView"), "WebViewNewCatalogue");

        /// <summary>
        /// Opens the preferences at the same path the program uses, so settings saved here are what
        /// the next form opened in the test reads.
        /// </summary>
        public static IUserPreferencesProvider Preferences() =>
            new XmlUserPreferencesProvider(Settings.Default.GetUserPreferencesPath(), LoggerFactory.CreateLogger());

        /// <summary>
        /// Each call makes a fresh random temp folder as the VCAT500 target, so the one file a
        /// transfer writes can be found with Directory.GetFiles(folder).Single().
        /// </summary>
        private static string SaveInterfaceSettings(bool transferZeroValues, VKAT500Encding encoding)
        {
            var folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            new InterfaceSettingsManager(Preferences(), AESEncryptionProviderFactory.GetAESEncryptionProvider()).SaveInterfaceSettings(new InterfaceSettingsModel
            {
                ComSettings = new ComSettings(),
                VKAT500Settings = new VKAT500Settings { TransferZeroValues = transferZeroValues, VCAT500Directory = folder, Encoding = encoding }
            });
            return folder;
        }

        private DesktopMainForm OpenMainForm()
        {
            var form = new DesktopMainForm(_logger);
            // Showing the form runs its load, which sets up the browser and loads the start page
            // before the test reads the view.
            form.Show();
            return form;
        }

        /// <summary>Runs the action while a timer closes the first message box and records its text.</summary>
        public static string AnswerMessageBox(Action action)
        {
            string text = null;
            // A WinForms timer ticks on the UI thread; because a message box runs its own modal
            // loop, Tick still fires while action() is blocked inside it.
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (sender, e) =>
            {
                // The box is found by its type name containing "MessageBox" rather than by a known
                // type.
                var box = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x.GetType().Name.Contains("MessageBox"));
                if (box != null)
                {
                    timer.Stop();
                    // Joins every child control's text and the private msgbox_text field with "|",
                    // so callers can search the whole text with Contains; if no box ever appears,
                    // null is returned.
                    text = string.Join("|", box.Controls.Cast<Control>().Select(x => x.Text).Concat(new[] { Field<string>(box, "msgbox_text") }));
                    box.Close();
                }
            };
            timer.Start();
            action();
            // Stopped again after the action, so a timer left over from a call that showed no box
            // cannot close a later one.
            timer.Stop();
            return text;
        }

        private static byte[] Json(string json) => Encoding.UTF8.GetBytes(json);

        /// <summary>
        /// One article, three work positions of 1.5, 1.2 and 0 work units, and one text line; the
        /// zero position is there to test TransferZeroValues.
        /// </summary>
        private const string Cart = @"{""showInclusiveTexts"":false,
            ""articlePositions"":[{""articleNumber"":""0 986 4ä"",""designation"":""Bremsbeläge"",""manufacturerName"":""BOSCH"",""supplierId"":""30"",
                ""quantity"":{""amount"":2,""unit"":""St""},""salesPrice"":{""amount"":45.5,""currency"":""EUR""},""purchasePrice"":{""amount"":30,""currency"":""EUR""}}],
            ""workPositions"":[{""designation"":""Bremsbeläge ersetzen"",""quantity"":{""amount"":1.5,""unit"":""WorkUnit""}},
                               {""designation"":""Scheiben prüfen"",""quantity"":{""amount"":1.2,""unit"":""WorkUnit""}},
                               {""designation"":""Nullposition"",""quantity"":{""amount"":0,""unit"":""WorkUnit""}}],
            ""textPositions"":[{""text"":""Hinweis""}]}";

        [Fact]
        public void VersionCheckAsksOnlyWhenAnUpdateIsThere()
        {
            var checker = new VersionChecker(_logger, false);
            var config = new UpdateConfig { MinimumSupportedVersion = "1.0", LatestVersion = "1.0.0.0", DesktopOptionalUpdateMessage = "optional", DesktopMandatoryUpdateMessage = "mandatory", DownloadUrl = "", DownloadErrorMessage = "download failed" };
            Assert.True(checker.VerifyVersion(config));

            config.LatestVersion = "9.0";
            // An optional update answered with Later is expected to let the program go on (true);
            // choosing update with an unusable empty DownloadUrl is expected to end in false.
            Assert.True(ClickInUpdateForm(() => checker.VerifyVersion(config), "optional", "laterButton"));
            Assert.False(ClickInUpdateForm(() => checker.VerifyVersion(config), "optional", "updateButton", "updateButton"));

            config.MinimumSupportedVersion = "2.0";
            // With the minimum above the running version no button is clicked: the first tick
            // checks the mandatory message and hidden Later button, then closes the form, and the
            // result must be false.
            Assert.False(ClickInUpdateForm(() => checker.VerifyVersion(config), "mandatory"));
        }

        /// <summary>Clicks the named buttons of the update form in turn; none closes the window.</summary>
        private static bool ClickInUpdateForm(Func<bool> verify, string expectedMessage, params string[] buttons)
        {
            // One name is consumed per tick, 150 ms apart, so each click happens after the form
            // has reacted to the one before.
            var clicks = buttons.ToList();
            var first = true;
            var timer = new System.Windows.Forms.Timer { Interval = 150 };
            timer.Tick += (sender, e) =>
            {
                var form = Application.OpenForms.OfType<UpdateForm>().FirstOrDefault();
                if (form == null) return;
                // Only the first tick sees the form as first shown; Later must be visible for
                // every message except "mandatory".
                if (first)
                {
                    Assert.Equal(expectedMessage, form.Controls["messageLabel"].Text);
                    Assert.Equal(expectedMessage != "mandatory", form.Controls["laterButton"].Visible);
                }
                else
                {
                    // no download address could be opened: the error message is shown, and only Close is left
                    Assert.StartsWith("download failed", form.Controls["messageLabel"].Text);
                    Assert.False(form.Controls["laterButton"].Visible);
                }
                first = false;
                // With all clicks done the test closes the form itself, since the buttons are not
                // expected to close it.
                if (clicks.Count == 0) { form.Close(); timer.Stop(); return; }
                ((Button)form.Controls[clicks[0]]).PerformClick();
                clicks.RemoveAt(0);
            };
            timer.Start();
            // The finally stops the timer even when verify throws, so it cannot tick into a later
            // test.
            try { return verify(); } finally { timer.Stop(); }
        }

        [Fact]
        public void UnreachableUpdateConfigIsAWebException()
        {
            // A null override is found by TryGetValue, so the server skips the file and answers
            // 404 even though UpdateConfig.json exists.
            Server.Overrides["UpdateConfig.json"] = null;
            try
            {
                Assert.Throws<WebException>(() => UpdateInfoProvider.UpdateProviderFactory().GetUpdateConfig());
            }
            finally
            {
                // Removed before the last check so the real file is served again to this and later
                // tests.
                Server.Overrides.TryRemove("UpdateConfig.json", out _);
            }
            Assert.NotNull(UpdateInfoProvider.UpdateProviderFactory().GetUpdateConfig().LatestVersion);
        }

        [Fact]
        public void ShellStartsAndLoadsTheCatalogue()
        {
            // Starts the built Shell under mono from its own folder, so it finds its files as when
            // installed.
            var start = new ProcessStartInfo("mono", "TelleVio.Desktop.Shell.exe") { WorkingDirectory = SetupToolsTests.Built("TelleVio.Desktop.Shell", ""), UseShellExecute = false, RedirectStandardOutput = true };
            // Empties the shared request log so only this run's requests are compared below.
            while (Server.Requested.TryDequeue(out _)) { }
            using (var process = Process.Start(start))
            {
                // Waits up to 150 × 100 ms = 15 s for the login page to be requested.
                for (var i = 0; i < 150 && !Server.Requested.Contains("GET login.html"); i++) Thread.Sleep(100);
                // Read before Kill: a Shell that had already crashed makes this false.
                var running = !process.HasExited;
                process.Kill();
                Assert.True(running);
            }
            // The startup order must be exact: update config, published version, URL whitelist,
            // then the login page; entries are method plus the raw URL without its leading slash.
            Assert.Equal(new[] { "GET UpdateConfig.json", "GET PublishedVersion.txt", "GET InternalUrlsWhitelist.json", "GET login.html" }, Server.Requested.ToArray());
        }

        [Fact]
        public void MainWindowSetsUpTheBrowserAndLoadsTheStartPage()
        {
            var caption = Settings.Default.ApplicationCaption;
            var cacheRoot = Path.Combine(Path.GetTempPath(), caption, "eo.webbrowser.cache.20.0.81.0");
            // An old version's cache folder is made first so the test can check that the form
            // deletes it.
            Directory.CreateDirectory(Path.Combine(cacheRoot, "2020.1.1"));
            new ProxySettingsManager(Preferences(), AESEncryptionProviderFactory.GetAESEncryptionProvider())
                .SaveProxySettings(new ProxySettingsModel(new Uri("http://localhost:3128"), "anna", "pw") { UseProxyServer = true, AuthenticationRequired = true });

            using (var form = OpenMainForm())
            {
                var view = ViewOf(form);
                Assert.Equal(caption, form.Text);
                Assert.Equal(Settings.Default.StartupUrl, view.Url);
                Assert.Contains("Catalogue login", view.PageText);
                Assert.True(view.IsReady);
                Assert.Equal(Path.Combine(cacheRoot, "2026.12.1"), EO.WebBrowser.Runtime.DefaultEngineOptions.CachePath);
                Assert.False(Directory.Exists(Path.Combine(cacheRoot, "2020.1.1")));
                var proxy = EO.WebBrowser.Runtime.DefaultEngineOptions.Proxy;
                Assert.Equal(new object[] { "localhost", 3128, "anna", "pw" }, new object[] { proxy.HostName, proxy.Port, proxy.UserName, proxy.Password });
            }
            // The proxy settings and the process-wide engine proxy are reset so later forms in the
            // same run go without a proxy.
            new ProxySettingsManager(Preferences(), AESEncryptionProviderFactory.GetAESEncryptionProvider()).SaveProxySettings(new ProxySettingsModel(new Uri("http://localhost:3128")) { UseProxyServer = false });
            EO.WebBrowser.Runtime.DefaultEngineOptions.Proxy = null;
        }

        [Fact]
        public void TransferCartWritesTheVcat500FileInTheSettingsEncoding()
        {
            var folder = SaveInterfaceSettings(false, VKAT500Encding.ANSI);
            using (var form = OpenMainForm())
            {
                ViewOf(form).SendRequest(CatalogueServer.Address + "dms-api/TransferCart", "POST", Json(Cart));
            }
            var bytes = File.ReadAllBytes(Directory.GetFiles(folder).Single());
            // ANSI output is read as Windows code page 1252; lines are fixed-width, so fields are
            // checked by column.
            var lines = Encoding.GetEncoding(1252).GetString(bytes).Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
            // Four lines: article, two work positions and the text; the zero work position is
            // dropped because TransferZeroValues was false.
            Assert.Equal(4, lines.Length);
            Assert.Contains("Bremsbeläge", lines[0]);
            // "0 986 4ä" is expected in columns 10 to 15 as "09864A".
            Assert.Equal("09864A", lines[0].Substring(10, 6).Trim());
            // 1.5 work units is expected to appear as "015 AW", and 1.2 as "012 AW" on the next
            // line.
            Assert.Equal("015 AW: Bremsbeläge ersetzen", lines[1].Substring(20, 28));
            Assert.Equal("012 AW: Scheiben prüfen", lines[2].Substring(20, 23));
            Assert.Contains("Hinweis", lines[3]);
            // 0xC3 is the first UTF-8 byte of ä and ü, so its absence shows the file was not
            // written as UTF-8.
            Assert.DoesNotContain((byte)0xC3, bytes);

            folder = SaveInterfaceSettings(true, VKAT500Encding.UTF8);
            using (var form = OpenMainForm())
            {
                ViewOf(form).SendRequest(CatalogueServer.Address + "dms-api/TransferCart", "POST", Json(Cart));
            }
            // A UTF8Encoding built with throwOnInvalidBytes true fails the read on any byte that
            // is not valid UTF-8.
            var text = File.ReadAllText(Directory.GetFiles(folder).Single(), new UTF8Encoding(false, true));
            Assert.Contains("Nullposition", text);
            Assert.Contains("Bremsbeläge", text);
        }

        [Fact]
        public void CredentialsAreSavedEncryptedAndAnsweredBack()
        {
            using (var form = OpenMainForm())
            {
                var view = ViewOf(form);
                view.SendRequest(CatalogueServer.Address + "dms-api/SaveUserCredentials", "POST", Json(@"{""customerNumber"":""4711"",""userName"":""jane"",""password"":""s3cret""}"));
                var answer = view.SendRequest(CatalogueServer.Address + "dms-api/GetSavedUserCredentials", "POST", null);
                Assert.Equal(@"{""customerNumber"":""4711"",""userName"":""jane"",""password"":""s3cret""}", answer.ReadBody());
                Assert.Equal("application/json;charset=utf-8", answer.ContentType);
            }
            var stored = File.ReadAllText(Settings.Default.GetUserPreferencesPath());
            Assert.Contains("name=\"UserCredentials\"", stored);
            // The credentials element is stored, but the password never appears as plain text in
            // the file.
            Assert.DoesNotContain("s3cret", stored);
        }

        /// <summary>Releases the preferences file that the test holds once a failure is logged.</summary>
        private class ReleasingLogger : ILogger
        {
            public Stream Held;
            /// <summary>
            /// Any logged message releases the held lock, so the save after a failure can open the
            /// file again.
            /// </summary>
            public void LogMessage(string message) { Held?.Dispose(); Held = null; }
            public void LogException(string calledFunction, Exception exception) { }
            public void LogFunctionCall(string callingClass, string calledFunction, string callingParameters) { }
        }

        [Fact]
        public void APreferencesFileThatCannotBeReadIsNotOverwritten()
        {
            var path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "UserPreferences.xml");
            var logger = new ReleasingLogger();
            var preferences = new XmlUserPreferencesProvider(path, logger);
            preferences.SaveSingleUserPreference("ProxySettings", "proxy");
            // An exclusive handle makes the next save fail to open the file; the provider's logged
            // failure then releases it through ReleasingLogger.
            logger.Held = new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
            preferences.SaveSingleUserPreference("UserCredentials", "login");
            // After the failed save the earlier value must still be readable, so the file was not
            // replaced by an empty or partial one.
            Assert.Equal("proxy", preferences.GetSinglePreferenceValue("ProxySettings"));
            preferences.SaveSingleUserPreference("UserCredentials", "login");
            // The second save, made after the lock is gone, adds its value beside the kept one.
            Assert.Equal(new[] { "proxy", "login" }, preferences.GetUserPreferences().Values);
        }

        [Fact]
        public void LoginIsCapturedSavedOnTheCatalogueAndFilledInAgain()
        {
            var output = new StringWriter();
            using (var form = OpenMainForm())
            {
                var view = ViewOf(form);
                // The posted password "p%26ss" is form-encoded; it must come back decoded as
                // "p&ss".
                view.SendRequest(Settings.Default.StartupUrl, "POST", Encoding.UTF8.GetBytes("_username=max&_password=p%26ss&_remember=1"));
                view.LoadUrl(CatalogueServer.Address + "catalogue.html?mode=desktopApplicationMode");
                // Loading the catalogue with mode=desktopApplicationMode is expected to end at the
                // same page with mode=desktopEdition.
                Assert.Equal(CatalogueServer.Address + "catalogue.html?mode=desktopEdition", view.Url);
                Assert.Contains("Parts catalogue", view.PageText);

                var console = Console.Out;
                Console.SetOut(output);
                // Console output is captured only for this load; the finally restores it even if
                // LoadUrl throws.
                try { view.LoadUrl(Settings.Default.StartupUrl); } finally { Console.SetOut(console); }
            }
            Assert.Contains("script: document.getElementsByName('_username')[0].value = \"max\";", output.ToString());
            Assert.Contains("script: document.getElementsByName('_password')[0].value = \"p&ss\";", output.ToString());
        }

        [Fact]
        public void InternalWindowsOpenInTheProgramOthersGoToTheSystemBrowser()
        {
            using (var form = OpenMainForm())
            {
                var view = ViewOf(form);
                var opened = view.OpenNewWindow(CatalogueServer.Address + "help.html");
                Assert.NotNull(opened);
                Assert.Contains("Catalogue help", opened.PageText);
                // An internal page opens in a form owned by the main form, with the application
                // caption.
                var host = Application.OpenForms.Cast<Form>().Single(x => x.Owner == form);
                Assert.Equal(Settings.Default.ApplicationCaption, host.Text);
                opened.Close();
                // Closing the opened view must also close its host form.
                Assert.DoesNotContain(host, Application.OpenForms.Cast<Form>());

                // Mono here has no working shell execute for addresses: reaching it shows the
                // address went to the system's browser, not into a window of the program.
                var external = Assert.Throws<Win32Exception>(() => view.OpenNewWindow("https://example.org/"));
                Assert.Contains("StartWithShellExecuteEx", external.StackTrace);
                // An address that is neither internal nor http(s) is expected to give back no
                // view.
                Assert.Null(view.OpenNewWindow("ftp://example.org/file"));
            }
        }

        [Fact]
        public void AFailingRouteShowsItsErrorMessage()
        {
            using (var form = OpenMainForm())
            {
                // A body that is not JSON makes the route fail; its message box text must name the
                // route "TransferCart".
                var message = AnswerMessageBox(() => ViewOf(form).SendRequest(CatalogueServer.Address + "dms-api/TransferCart", "POST", Json("{not json")));
                Assert.Contains("\"TransferCart\"", message);
            }
        }
    }
}
