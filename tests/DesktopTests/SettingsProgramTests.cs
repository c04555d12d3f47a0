/*
 * Drives the settings form built by the settings program's entry point, through its proxy tab and
 * its interface tab. Values are read back through new settings managers over the shared test
 * preferences. A helper answers the message boxes and returns their text, and private handlers and
 * dialogs are reached by reflection. A shared test server plays the proxy, and a successful OK
 * click is recognised by the quit message it leaves behind.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NewCatalogue.Desktop.CatalogueModule;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Encryption;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.ProxySettings;
using NewCatalogue.Desktop.CatalogueModule.Properties;
using Xunit;

namespace DesktopTests
{
    /// <summary>
    /// The settings program's jobs, through SettingsForm as its Main creates it.
    /// </summary>
    public class SettingsProgramTests
    {
        /// <summary>
        /// Shared test server; its Requested record shows which requests reached it as the proxy.
        /// </summary>
        private static readonly CatalogueServer Server = CatalogueServer.Instance;

        /// <summary>
        /// A new manager on each call reads what is stored, not anything the form holds in memory.
        /// </summary>
        private static ProxySettingsManager Proxies() =>
            new ProxySettingsManager(DesktopProgramTests.Preferences(), AESEncryptionProviderFactory.GetAESEncryptionProvider());

        private static InterfaceSettingsManager Interfaces() =>
            new InterfaceSettingsManager(DesktopProgramTests.Preferences(), AESEncryptionProviderFactory.GetAESEncryptionProvider());

        /// <summary>
        /// Searches nested controls as well, and Single fails the test unless exactly one control
        /// has the name.
        /// </summary>
        private static T Find<T>(Form form, string name) where T : Control => (T)form.Controls.Find(name, true).Single();

        private static SettingsForm Open()
        {
            var form = NewCatalogue.Desktop.Settings.Program.CreateSettingsForm();
            // Showing the form raises its Load event, which Windows Forms raises only when a form
            // is first shown.
            form.Show();
            return form;
        }

        /// <summary>
        /// A LinkLabel has no PerformClick, so the click handler is invoked directly with empty
        /// event arguments. The result is the text of the message box the handler opens.
        /// </summary>
        private static string TestSettings(SettingsForm form) =>
            DesktopProgramTests.AnswerMessageBox(() => typeof(SettingsForm).GetMethod("TestSettingsLinkLabel_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty }));

        /// <summary>
        /// Whether the action ended the application: Application.Exit leaves a quit message that
        /// ends the next modal loop at once, which a dialog here takes up.
        /// </summary>
        private static bool EndsApplication(Action action)
        {
            // The action runs first, so any quit message it posts is already queued when the
            // dialog starts its loop.
            action();
            var timedOut = false;
            using (var sink = new Form { ShowInTaskbar = false })
            using (var timer = new Timer { Interval = 1000 })
            {
                // If no quit message ended the dialog, the timer closes it after a second and
                // marks the run as one that did not end the application.
                timer.Tick += (sender, e) => { timedOut = true; sink.Close(); };
                timer.Start();
                sink.ShowDialog();
            }
            return !timedOut;
        }

        [Fact]
        public void ProxySettingsAreShownTestedAndSaved()
        {
            // the catalogue's host has no DNS entry: only the proxy, played by the test server, reaches it
            var startupUrl = Settings.Default.StartupUrl;
            // Set through the indexer and put back in the finally block, so the other tests see
            // the usual start URL.
            Settings.Default["StartupUrl"] = "http://catalogue.test:8765/login.html";
            // Stored before the form opens: the proxy is on at an address where nothing answers,
            // and authentication is off.
            Proxies().SaveProxySettings(new ProxySettingsModel(new Uri("http://localhost:1"), "anna", "pw") { UseProxyServer = true, AuthenticationRequired = false });
            try
            {
                using (var form = Open())
                {
                    Assert.Equal(Settings.Default.ApplicationCaption, form.Text);
                    Assert.True(Find<CheckBox>(form, "UseProxyServerCheckbox").Checked);
                    // The saved address went through Uri, which adds the trailing slash.
                    Assert.Equal("http://localhost:1/", Find<TextBox>(form, "ProxyServerAddressTextbox").Text);
                    Assert.True(Find<Panel>(form, "ProxyServerAddressPanel").Enabled);
                    // The user name fields follow the authentication box and stay disabled until
                    // it is checked.
                    Assert.False(Find<Control>(form, "UserNameLayoutPanel").Enabled);
                    Find<CheckBox>(form, "AuthenticationRequiredCheckbox").Checked = true;
                    Assert.True(Find<Control>(form, "UserNameLayoutPanel").Enabled);

                    // the proxy does not answer: the test fails, and OK does not save
                    Assert.Contains("test failed", TestSettings(form));
                    // OK tests the settings first. When the test fails it shows the message and
                    // saves nothing, as the unchanged stored authentication flag shows.
                    Assert.Contains("test failed", DesktopProgramTests.AnswerMessageBox(() => Find<Button>(form, "ProxySettingsOKButton").PerformClick()));
                    Assert.False(Proxies().GetProxySettings().AuthenticationRequired);

                    Find<TextBox>(form, "ProxyServerAddressTextbox").Text = CatalogueServer.Address;
                    Assert.Contains("tested successfully", TestSettings(form));
                    // The absolute URL in the request line shows that the request went to the test
                    // server as a proxy request.
                    Assert.Contains("GET http://catalogue.test:8765/login.html", Server.Requested);

                    Find<CheckBox>(form, "UseProxyServerCheckbox").Checked = false;
                    Assert.False(Find<Panel>(form, "ProxyServerAddressPanel").Enabled);
                    Assert.False(Find<Control>(form, "UserNameLayoutPanel").Enabled);
                    Assert.Contains("test failed", TestSettings(form));
                    // With the proxy off, OK saves and ends the application even though the test
                    // just above failed.
                    Assert.True(EndsApplication(() => Find<Button>(form, "ProxySettingsOKButton").PerformClick()));
                }
            }
            finally
            {
                Settings.Default["StartupUrl"] = startupUrl;
            }
            var saved = Proxies().GetProxySettings();
            Assert.False(saved.UseProxyServer);
            Assert.True(saved.AuthenticationRequired);
            Assert.Equal("anna", saved.UserName);
            // The user name is kept, yet it does not appear in plain text in the preferences file.
            Assert.DoesNotContain("anna", File.ReadAllText(Settings.Default.GetUserPreferencesPath()));
        }

        [Fact]
        public void ProxyAddressMustBeHttp()
        {
            using (var form = Open())
            {
                Find<CheckBox>(form, "UseProxyServerCheckbox").Checked = true;
                Find<TextBox>(form, "ProxyServerAddressTextbox").Text = "ftp://proxy.local";
                // OK and the test link refuse a non-HTTP address with the same message.
                Assert.Contains("requires a server address", DesktopProgramTests.AnswerMessageBox(() => Find<Button>(form, "ProxySettingsOKButton").PerformClick()));
                Assert.Contains("requires a server address", TestSettings(form));
            }
        }

        [Fact]
        public void InterfaceSettingsAreSavedForAnExistingWritableFolder()
        {
            var folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            using (var form = Open())
            {
                // The private folder dialog is read so its path can be set without showing the
                // dialog.
                var browser = (FolderBrowserDialog)typeof(SettingsForm).GetField("vkat500SettingPathFolderBrowser", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                // Index 1 selects the interface settings tab.
                Find<TabControl>(form, "SettingsTabControl").SelectedIndex = 1;
                Find<CheckBox>(form, "comTransferZeroValuesCheckbox").Checked = true;
                Find<CheckBox>(form, "comAddNumbersToWorkDescriptionsForCartTransferCheckbox").Checked = true;
                Find<RadioButton>(form, "vkat500AnsiRadioButton").Checked = true;

                // Creating the folder and then deleting it gives a path that no longer exists.
                browser.SelectedPath = Directory.CreateDirectory(Path.Combine(folder, "gone")).FullName;
                Directory.Delete(browser.SelectedPath);
                Assert.Contains("Missing VKAT500 export folder path", DesktopProgramTests.AnswerMessageBox(() => Find<Button>(form, "InterfaceSettingsOKButton").PerformClick()));
                // The refused path was not stored.
                Assert.NotEqual(browser.SelectedPath, Interfaces().GetInterfaceSettings().VKAT500Settings.VCAT500Directory);

                browser.SelectedPath = folder;
                Assert.True(EndsApplication(() => Find<Button>(form, "InterfaceSettingsOKButton").PerformClick()));
            }
            var saved = Interfaces().GetInterfaceSettings();
            Assert.Equal(folder, saved.VKAT500Settings.VCAT500Directory);
            Assert.Equal(VKAT500Encding.ANSI, saved.VKAT500Settings.Encoding);
            Assert.True(saved.ComSettings.TransferZeroValues);
            Assert.True(saved.ComSettings.AddNumbersToWorkDescriptionsForCartTransfer);
            // The folder path does not appear in plain text in the preferences file.
            Assert.DoesNotContain(folder, File.ReadAllText(Settings.Default.GetUserPreferencesPath()));
        }
    }
}
