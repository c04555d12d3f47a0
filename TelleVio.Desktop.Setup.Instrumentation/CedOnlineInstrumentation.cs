/*
 * Registers and unregisters the online client's COM components by running RegAsm.exe and two
 * self-registering wrapper executables as hidden child processes. Each public method first finds
 * RegAsm from the .NET Framework InstallRoot registry value and throws if the framework key is
 * absent. It then runs its steps in a fixed order: the DLL through RegAsm, then NCCom1Wrapper.exe,
 * then NCCom2Wrapper.exe. The captured output of every step goes into one log, which is printed to
 * the console and added to logfile.txt in the given folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.Win32;

namespace TelleVio.Desktop.Setup.Instrumentation
{
    /// <summary>
    /// The class has no fields, so every call builds its own start info and log buffer, and calls
    /// share no state.
    /// </summary>
    public class CedOnlineInstrumentation
    {
        /// <summary>
        /// Registers the online client's components. RegAsm uses /codebase so the assembly is
        /// resolved from its install path rather than the GAC. The two wrapper executables register
        /// themselves with /regserver.
        /// </summary>
        public void RegisterCedOnlineComs(string cedOnlinePath)
        {
            RegistryKey regKey = null;
            // regAsmPath stays null only on the branch that throws, so it is always set by the
            // time a process starts.
            string regAsmPath = null;

            // The branch follows the operating system's bitness, not the bitness of this process.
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
                // The framework root comes from the 32-bit view on 64-bit systems, so the 32-bit
                // RegAsm writes 32-bit COM registrations.
                regAsmPath = Path.Combine(SafeToString(regKey.GetValue("InstallRoot")), @"v4.0.30319\RegAsm.exe");
                // The key handle is released before any child process is started.
                regKey.Close();
            }
            else
            {
                // If the .NET Framework key is missing, this fails before anything is registered
                // or logged.
                if (Environment.Is64BitOperatingSystem)
                {
                    // The registry path is passed as the exception's FileName, so a caller can see
                    // which key was looked up.
                    throw new FileNotFoundException("Registry-Schlüssel wurde nicht gefunden!", @"SOFTWARE\Wow6432Node\Microsoft\.NETFramework");
                }
                else
                {
                    throw new FileNotFoundException("Registry-Schlüssel wurde nicht gefunden!", @"SOFTWARE\Microsoft\.NETFramework");
                }
            }

            // For each step the log gets the file name, the arguments, the captured output and a
            // separator line.
            StringBuilder logs = new StringBuilder();
            ProcessStartInfo psInfo = new ProcessStartInfo();
            psInfo.FileName = regAsmPath;
            // The DLL name contains spaces, so the argument must stay quoted.
            psInfo.Arguments = "/register /codebase \"" + Path.Combine(cedOnlinePath, "TalnoVia.online Desktop Edition Com.dll") + "\"";
            // CreateNoWindow and the hidden style keep the console tools from opening windows
            // during setup.
            psInfo.CreateNoWindow = true;
            psInfo.WindowStyle = ProcessWindowStyle.Hidden;
            // UseShellExecute must be false, because standard output can only be redirected when
            // the process is started directly.
            psInfo.UseShellExecute = false;
            // Only standard output is captured, and standard error is not read into the log.
            psInfo.RedirectStandardOutput = true;
            // Each process is disposed after its output has been drained. Reading stdout to the
            // end waits for the child to close its output, which keeps the steps sequential.
            using (Process regAsm = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                // The exit code is not inspected, so the next step runs whatever RegAsm reported,
                // and this output is the only record of the result.
                logs.AppendLine(regAsm.StandardOutput.ReadToEnd());
                // A line of 40 dashes separates the steps in the log.
                logs.AppendLine("".PadRight(40, '-'));
            }

            // Only FileName and Arguments change. Redirection and hidden-window settings carry
            // over from the RegAsm step.
            psInfo.FileName = "\"" + Path.Combine(cedOnlinePath, "NCCom1Wrapper.exe") + "\"";
            // /regserver tells the wrapper executable to write its own COM registration.
            psInfo.Arguments = "/regserver";
            using (Process regSvr = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regSvr.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            // The second wrapper is registered only after the first one's output stream has
            // closed.
            psInfo.FileName = "\"" + Path.Combine(cedOnlinePath, "NCCom2Wrapper.exe") + "\"";
            psInfo.Arguments = "/regserver";
            using (Process regSvr = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regSvr.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            // Console.Write with a StringBuilder prints its ToString text, the same text that is
            // then added to the file.
            Console.Write(logs);
            // The log is appended to logfile.txt, so entries from repeated runs accumulate.
            File.AppendAllText(Path.Combine(cedOnlinePath, "logfile.txt"), logs.ToString());
        }

        /// <summary>
        /// Mirror of RegisterCedOnlineComs. It unregisters the same DLL and the same wrappers in
        /// the same order.
        /// </summary>
        public void UnregisterCedOnlineComs(string cedOnlinePath)
        {
            // Same RegAsm lookup as in RegisterCedOnlineComs, with the same exception when the
            // framework key is missing.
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
            ProcessStartInfo psInfo = new ProcessStartInfo();
            psInfo.FileName = regAsmPath;
            // Unregistering needs no /codebase, because RegAsm only removes the entries that
            // belong to the assembly's types.
            psInfo.Arguments = "/unregister \"" + Path.Combine(cedOnlinePath, "TalnoVia.online Desktop Edition Com.dll") + "\"";
            psInfo.CreateNoWindow = true;
            psInfo.WindowStyle = ProcessWindowStyle.Hidden;
            psInfo.UseShellExecute = false;
            psInfo.RedirectStandardOutput = true;
            // As in registration, disposing the process at the end of the block releases its
            // handle after the output has been read.
            using (Process regAsm = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regAsm.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            psInfo.FileName = "\"" + Path.Combine(cedOnlinePath, "NCCom1Wrapper.exe") + "\"";
            // /unregserver makes the wrapper remove the registration it created with /regserver.
            psInfo.Arguments = "/unregserver";
            using (Process regSvr = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regSvr.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            psInfo.FileName = "\"" + Path.Combine(cedOnlinePath, "NCCom2Wrapper.exe") + "\"";
            psInfo.Arguments = "/unregserver";
            using (Process regSvr = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regSvr.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            Console.Write(logs);
            // Registration and unregistration runs go to the same logfile.txt, so the file holds
            // the history of both in order.
            File.AppendAllText(Path.Combine(cedOnlinePath, "logfile.txt"), logs.ToString());
        }

        /// <summary>
        /// Unregisters the NewCatalogue COM DLL together with the same wrapper executables from the
        /// given folder.
        /// </summary>
        public void UnregisterNewCatalogueComs(string cedOnlinePath)
        {
            // The RegAsm lookup repeats the one in the other two methods, so the same framework
            // key is needed here.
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
            ProcessStartInfo psInfo = new ProcessStartInfo();
            psInfo.FileName = regAsmPath;
            // Only the DLL name differs from UnregisterCedOnlineComs, and it is taken from the
            // same folder that holds the wrappers.
            psInfo.Arguments = "/unregister \"" + Path.Combine(cedOnlinePath, "NewCatalogue.Desktop.Com.dll") + "\"";
            psInfo.CreateNoWindow = true;
            psInfo.WindowStyle = ProcessWindowStyle.Hidden;
            psInfo.UseShellExecute = false;
            psInfo.RedirectStandardOutput = true;
            using (Process regAsm = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regAsm.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            // The wrappers are unregistered here and again by UnregisterCedOnlineComs during
            // installation. A repeated /unregserver is logged like any other step.
            psInfo.FileName = "\"" + Path.Combine(cedOnlinePath, "NCCom1Wrapper.exe") + "\"";
            // The wrapper steps match UnregisterCedOnlineComs and run in the same order,
            // NCCom1Wrapper before NCCom2Wrapper.
            psInfo.Arguments = "/unregserver";
            using (Process regSvr = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regSvr.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            psInfo.FileName = "\"" + Path.Combine(cedOnlinePath, "NCCom2Wrapper.exe") + "\"";
            psInfo.Arguments = "/unregserver";
            using (Process regSvr = Process.Start(psInfo))
            {
                logs.AppendLine(psInfo.FileName);
                logs.AppendLine(psInfo.Arguments);
                logs.AppendLine(regSvr.StandardOutput.ReadToEnd());
                logs.AppendLine("".PadRight(40, '-'));
            }

            Console.Write(logs);
            // The log lands in the folder that was passed in, next to the unregistered components.
            File.AppendAllText(Path.Combine(cedOnlinePath, "logfile.txt"), logs.ToString());
        }

        /// <summary>
        /// Turns a missing registry value into "" instead of throwing on null.
        /// </summary>
        private string SafeToString(object o)
        {
            // A present value of any type becomes its ToString text. Only a null value turns into
            // "", and Path.Combine then yields a relative RegAsm path.
            return o != null ? o.ToString() : string.Empty;
        }
    }
}
