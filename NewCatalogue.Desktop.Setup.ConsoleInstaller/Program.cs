using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.IO;

namespace NewCatalogue.Desktop.Setup.ConsoleInstaller
{
    internal class Program
    {
        /// <summary>
        /// Selects the all-users Start menu folder when passed to SHGetSpecialFolderPath.
        /// </summary>
        private const Int32 CSIDL_COMMON_STARTMENU = 22;

        [DllImport("shell32.dll")]
        private static extern bool SHGetSpecialFolderPath(
            IntPtr hwndOwner, [Out] StringBuilder lpszPath, int nFolder, bool fCreate);

        static void Main(string[] args)
        {
            // Each product code is removed in turn; because UninstallVersion swallows every
            // exception, one failing code does not stop the others.
            UninstallVersion("{22BA2BC3-D4AB-45CD-A447-FA6466DB7FE6}");
            UninstallVersion("{2C4CC258-BDE0-4399-B6CB-FAB9ECEDB2D6}");
            UninstallVersion("{7E2E21A3-94F3-46BE-B993-F8312A6EFC14}");
            UninstallVersion("{B2EF0CA3-791E-4311-A630-1EDED3035D34}");
            UninstallVersion("{F8095EAF-1B53-4EBE-B658-858F207F958C}");
        }

        static void UninstallVersion(string productCode)
        {
            // /X uninstalls the product, /qn runs it with no UI, and /norestart suppresses any
            // reboot.
            string arguments = "/X" + productCode + " /qn /norestart";
            try
            {
                // Windows Installer runs one installation at a time, so each uninstall is awaited
                // before the shortcut check and the next product code; its result is ignored.
                using (Process process = Process.Start("MsiExec.exe", arguments))
                {
                    process.WaitForExit();
                }
                // Runs after every uninstall that started, so it may run up to five times.
                UninstallInformationAndSupportShortcut();
            }
            catch (Exception)
            {
            }
        }

        private static void UninstallInformationAndSupportShortcut()
        {
            // Capacity 260 matches MAX_PATH, the buffer size the shell API writes into.
            StringBuilder path = new StringBuilder(260);

            // fCreate is false, so the folder is not created.
            SHGetSpecialFolderPath(IntPtr.Zero, path, CSIDL_COMMON_STARTMENU, false);

            string shortcutPath = path + @"\Programs\TalnoVia.online Desktop Edition\Information & support.lnk";
            if (File.Exists(shortcutPath))
            {
                // Any exception here reaches the empty catch in UninstallVersion.
                File.Delete(shortcutPath);
            }
        }
    }
}
