/*
 * Entry point of the setup helper. The argument u selects uninstallation and anything else selects
 * installation, and each path first appends a marker word to logfile.txt next to the executable.
 * Installation unregisters the components of any older installation it finds, then unregisters the
 * current components before registering them again.
 */
using System;
using System.IO;

namespace TelleVio.Desktop.Setup.Instrumentation
{
    class Program
    {
        static void Main(string[] args)
        {
            // Only a first argument of exactly "u" selects uninstallation. No arguments, or any
            // other value, lead to installation.
            if (args != null && args.Length > 0 && args[0] == "u")
            {
                // AppendAllText adds no newline, so marker words from repeated runs run together
                // in the log.
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logfile.txt"), "uninstallation");
                CedOnlineInstrumentation online = new CedOnlineInstrumentation();
                online.UnregisterCedOnlineComs(AppDomain.CurrentDomain.BaseDirectory);
            }
            else
            {
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logfile.txt"), "installation");

                // unregister all components to ensure a clear state
                CedClassicInstrumentation classic = new CedClassicInstrumentation();
                string cedOld = classic.CEDSmartClientInstallationPath();
                // An empty string means either no registry key or no Programm\Net.exe, so this
                // installation is skipped.
                if (cedOld != "")
                {
                    classic.UnregisterOldCEDComs(cedOld);
                }

                string cedOldOffline = classic.CEDOfflineInstallationPath();
                if (cedOldOffline != "")
                {
                    classic.UnregisterOldCEDComs(cedOldOffline);
                }

                CedOnlineInstrumentation online = new CedOnlineInstrumentation();
                online.UnregisterNewCatalogueComs(AppDomain.CurrentDomain.BaseDirectory);
                online.UnregisterCedOnlineComs(AppDomain.CurrentDomain.BaseDirectory);

                // register the components
                online.RegisterCedOnlineComs(AppDomain.CurrentDomain.BaseDirectory);
            }
        }
    }
}
