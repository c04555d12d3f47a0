/*
 * Starts the desktop application by checking the running version against the fetched update
 * configuration before showing the main form. Any failed check, or a web error while fetching,
 * ends the process with exit code 1.
 */
using NewCatalogue.Desktop.CatalogueModule;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using NewCatalogue.Desktop.CatalogueModule.UserInterface;
using NewCatalogue.Desktop.CatalogueModule.Updates;
using System;
using System.Net;
using System.Windows.Forms;

namespace TelleVio.Desktop.Shell
{
    public class Shell
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            // Must run before any window is created, or Windows Forms throws
            // InvalidOperationException.
            Application.SetCompatibleTextRenderingDefault(false);
            ILogger logger = LoggerFactory.CreateLogger();
            VersionChecker versionChecker = new VersionChecker(logger, false);
            UpdateInfoProvider updateInfo = UpdateInfoProvider.UpdateProviderFactory();
            MessageDisplayer messageDisplayer = new MessageDisplayer();
            try
            {
                UpdateConfig updateConfig = updateInfo.GetUpdateConfig();
                // A false result from VerifyVersion means the app must close.
                bool shouldAppBeClosed = !versionChecker.VerifyVersion(updateConfig);
                if (shouldAppBeClosed)
                {
                    // Environment.Exit ends the process here, so Application.Run is never reached.
                    Environment.Exit(1);
                }
            }
            catch (WebException err)
            {
                // Only WebException is caught, so other exceptions escape Main.
                logger.LogException("GetUpdateConfig", err);
                messageDisplayer.DisplayInternetConnectionProblemMessage();
                Environment.Exit(1);
            }
            Application.Run(new DesktopMainForm(logger));
        }
    }
}
