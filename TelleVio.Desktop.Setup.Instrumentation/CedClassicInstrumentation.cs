/*
 * Finds earlier installations through HKLM registry keys and removes their COM registrations by
 * running external tools. The two path lookups each read PathProg from their own key, using the
 * Wow6432Node view on a 64-bit OS. They return that path only when Programm\Net.exe exists under
 * it, and an empty string otherwise. UnregisterOldCEDComs takes such a path and locates RegAsm.exe
 * under the .NET Framework install root. It then runs three unregister commands in order, gathers
 * each command line with its standard output, and writes the gathered log to the console at the
 * end.
 */
using Microsoft.Win32;
using System;
using System.Diagnostics;
using System.IO;
using System.Text;

namespace TelleVio.Desktop.Setup.Instrumentation
{
    internal class CedClassicInstrumentation
    {
        /// <summary>
        /// A missing .NET Framework key throws FileNotFoundException before any process starts. If
        /// Process.Start throws for any step, the remaining steps and the console output are
        /// skipped.
        /// </summary>
        public void UnregisterOldCEDComs(string cedPath)
        {
            RegistryKey regKey = null;
            string regAsmPath = null;

            if (Environment.Is64BitOperatingSystem)
            {
                regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Wow6432Node\Microsoft\.NETFramework", false);
            }
            else
            {
                regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\.NETFramework", false);
            }

            if (regKey != null)
            {
                // A missing InstallRoot becomes an empty string through SafeToString. The path is
                // then only the relative v4.0.30319\RegAsm.exe.
                regAsmPath = Path.Combine(SafeToString(regKey.GetValue("InstallRoot")), @"v4.0.30319\RegAsm.exe");
                regKey.Close();
            }
            else
            {
                if (Environment.Is64BitOperatingSystem)
                {
                    throw new FileNotFoundException("Registry-Schlüssel wurde nicht gefunden!", @"SOFTWARE\Wow6432Node\Microsoft\.NETFramework");
                }
                else
                {
                    throw new FileNotFoundException("Registry-Schlüssel wurde nicht gefunden!", @"SOFTWARE\Microsoft\.NETFramework");
                }
            }

            StringBuilder logs = new StringBuilder();
            // This ProcessStartInfo is reused for all three runs, and only FileName and Arguments
            // change, so the hidden window and the redirected output carry over. Only standard
            // output is captured, not standard error.
            ProcessStartInfo psInfo = new ProcessStartInfo
            {
                FileName = regAsmPath,
                Arguments = "/unregister \"" + Path.Combine(cedPath, @"Programm\prjKatalogAXNET.dll") + "\"",
                CreateNoWindow = true,
                WindowStyle = ProcessWindowStyle.Hidden,
                UseShellExecute = false,
                RedirectStandardOutput = true
            };
            Process process = Process.Start(psInfo);
            logs.AppendLine(psInfo.FileName);
            logs.AppendLine(psInfo.Arguments);
            // ReadToEnd blocks until the tool closes its output, which keeps the three steps
            // strictly one after another.
            logs.AppendLine(process.StandardOutput.ReadToEnd());
            logs.AppendLine("".PadRight(40, '-'));
            process.Dispose();

            // Unlike the RegAsm path, this executable path is wrapped in quotes, and the
            // executable itself handles /unregserver.
            psInfo.FileName = "\"" + Path.Combine(cedPath, @"Programm\prjkatalogax.exe") + "\"";
            psInfo.Arguments = "/unregserver";
            process = Process.Start(psInfo);
            logs.AppendLine(psInfo.FileName);
            logs.AppendLine(psInfo.Arguments);
            logs.AppendLine(process.StandardOutput.ReadToEnd());
            logs.AppendLine("".PadRight(40, '-'));
            process.Dispose();

            psInfo.FileName = "\"" + Path.Combine(cedPath, @"Programm\CEDComWrapper.exe") + "\"";
            psInfo.Arguments = "/unregserver";
            process = Process.Start(psInfo);
            logs.AppendLine(psInfo.FileName);
            logs.AppendLine(psInfo.Arguments);
            logs.AppendLine(process.StandardOutput.ReadToEnd());
            logs.AppendLine("".PadRight(40, '-'));
            process.Dispose();

            Console.Write(logs);
        }

        public string CEDSmartClientInstallationPath()
        {
            string wow6432 = "";
            if (Environment.Is64BitOperatingSystem)
            {
                wow6432 = @"Wow6432Node\";
            }

            // On a 64-bit OS this opens, for example, SOFTWARE\Wow6432Node\rennodor\TalnoVia
            // SmartClient, which is the 32-bit registry view.
            RegistryKey regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\" + wow6432 + @"rennodor\TalnoVia SmartClient", false);
            if (regKey != null)
            {
                // If PathProg is missing, pathProg is empty and the check below looks for
                // Programm\Net.exe relative to the working directory.
                string pathProg = regKey.GetValue("PathProg", string.Empty).ToString();

                if (File.Exists(Path.Combine(pathProg, @"Programm\Net.exe")))
                {
                    regKey.Close();
                    return pathProg;
                }

                regKey.Close();
            }

            return "";
        }

        public string CEDOfflineInstallationPath()
        {
            string wow6432 = "";
            if (Environment.Is64BitOperatingSystem)
            {
                wow6432 = @"Wow6432Node\";
            }

            // This is the same lookup as the SmartClient one, but it reads the key without the
            // SmartClient suffix.
            RegistryKey regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\" + wow6432 + @"rennodor\TalnoVia", false);
            if (regKey != null)
            {
                string pathProg = regKey.GetValue("PathProg", string.Empty).ToString();

                if (File.Exists(Path.Combine(pathProg, @"Programm\Net.exe")))
                {
                    regKey.Close();
                    return pathProg;
                }

                regKey.Close();
            }

            return "";
        }
        /// <summary>
        /// Turns a null registry value into an empty string so that Path.Combine never receives
        /// null.
        /// </summary>
        private string SafeToString(object o)
        {
            return o != null ? o.ToString() : string.Empty;
        }
    }
}
