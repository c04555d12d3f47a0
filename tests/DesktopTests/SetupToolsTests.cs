/*
 * Runs two setup executables under Mono in a scratch folder and checks what they did. Each test
 * copies built executables and helper programs into the folder and points the tool at them through
 * registry values under HKEY_LOCAL_MACHINE. It also adds symbolic links so that quoted
 * Windows-style paths resolve. After a run the tests read the exit code, the combined output, the
 * tool's logfile.txt and the calls.log files left in the folders. Dispose removes the registry
 * keys, the link and the scratch folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using Xunit;

namespace DesktopTests
{
    /// <summary>
    /// Runs the two setup tools as their users do, in a scratch folder, against the stand-ins of
    /// the Windows programs they call (stubs/WindowsTools).
    /// </summary>
    public class SetupToolsTests : IDisposable
    {
        /// <summary>
        /// The install tool reads InstallRoot under this key to find the folder that holds RegAsm.
        /// </summary>
        private const string FrameworkKey = @"SOFTWARE\Wow6432Node\Microsoft\.NETFramework";
        /// <summary>
        /// Holds PathProg, the folder of an earlier installation that the tool checks for.
        /// </summary>
        private const string SmartClientKey = @"SOFTWARE\Wow6432Node\rennodor\TalnoVia SmartClient";
        /// <summary>
        /// Created for each test instance, since xUnit makes a new instance for each test.
        /// </summary>
        private readonly string _dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;

        /// <summary>
        /// Four folders up from the test assembly; the base path for built projects and helper
        /// files.
        /// </summary>
        public static readonly string Root = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(SetupToolsTests).Assembly.Location), "../../../.."));

        /// <summary>
        /// Path of a project's Debug build output.
        /// </summary>
        public static string Built(string project, string file) => Path.Combine(Root, project, "bin/Debug", file);

        /// <summary>
        /// Creates the target's folder first and overwrites any existing file.
        /// </summary>
        private string Copy(string source, string relativeTarget)
        {
            var target = Path.Combine(_dir, relativeTarget);
            Directory.CreateDirectory(Path.GetDirectoryName(target));
            File.Copy(source, target, true);
            return target;
        }

        /// <summary>
        /// The executable is started through mono. The extra name/value pairs go into its
        /// environment after MONO_IOMAP, so they can override it.
        /// </summary>
        public static (int exitCode, string output) Run(string exe, string arguments, string workingDirectory, params (string, string)[] environment)
        {
            var start = new ProcessStartInfo("mono", "\"" + exe + "\" " + arguments)
            {
                UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true, WorkingDirectory = workingDirectory
            };
            // MONO_IOMAP=all has Mono map backslashes and letter case in file paths, which the
            // tools' Windows-style paths rely on.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            foreach (var (name, value) in environment) start.EnvironmentVariables[name] = value;
            using (var process = Process.Start(start))
            {
                // Standard error is read in the background while standard output is read to the
                // end, so neither pipe can fill and stall the child. The returned text is the
                // output followed by the errors.
                var error = process.StandardError.ReadToEndAsync();
                var output = process.StandardOutput.ReadToEnd() + error.Result;
                process.WaitForExit();
                return (process.ExitCode, output);
            }
        }

        /// <summary>
        /// libc calls for creating symbolic links and setting file modes, used by the link setup
        /// below.
        /// </summary>
        [DllImport("libc")] private static extern int symlink(string target, string link);
        [DllImport("libc")] private static extern int chmod(string path, int mode);

        // The tool quotes the self-registering executables' paths; Mono starts such a name only as a
        // path relative to the current folder, through a link named " to / and a link beside the
        // executable whose name ends in the quote (with a Windows path, also under the name with its
        // backslash), and only when the file may be executed.
        private void SelfRegisteringServer(string folder, string name)
        {
            var exe = Copy(Built("stubs/WindowsTools/SelfRegisteringServer", "SelfRegisteringServer.exe"), Path.Combine(folder, name.Replace('\\', '/')));
            // Octal 755 grants read, write and execute to the owner, and read and execute to
            // everyone else.
            chmod(exe, Convert.ToInt32("755", 8));
            // A relative link named after the executable plus a trailing quote, pointing at the
            // executable beside it.
            symlink(Path.GetFileName(exe), exe + "\"");
            // For a name with a backslash, a link whose name contains the backslash itself points
            // at the file in its subfolder.
            if (name.Contains("\\")) symlink(name.Replace('\\', '/'), Path.Combine(_dir, folder, name) + "\"");
        }

        private string[] Calls(string folder)
        {
            var log = Path.Combine(_dir, folder, "calls.log");
            // A missing log means no calls were made and is returned as an empty array.
            return File.Exists(log) ? File.ReadAllLines(log) : new string[0];
        }

        /// <summary>
        /// Lays out an install in the scratch folder: the tool in setup, RegAsm under
        /// Framework/v4.0.30319 and two self-registering servers. It also adds an empty COM
        /// library, the quote link at the folder root and InstallRoot pointing at Framework.
        /// </summary>
        private string InstallInstrumentation()
        {
            var exe = Copy(Built("TelleVio.Desktop.Setup.Instrumentation", "TelleVio.Desktop.Setup.Instrumentation.exe"), "setup/TelleVio.Desktop.Setup.Instrumentation.exe");
            Copy(Built("stubs/WindowsTools/RegAsm", "RegAsm.exe"), "Framework/v4.0.30319/RegAsm.exe");
            SelfRegisteringServer("setup", "NCCom1Wrapper.exe");
            SelfRegisteringServer("setup", "NCCom2Wrapper.exe");
            // The link named " points at /, so a quoted absolute path read relative to the working
            // folder reaches the real root.
            symlink("/", Path.Combine(_dir, "\""));
            File.WriteAllText(Path.Combine(_dir, "setup/TalnoVia.online Desktop Edition Com.dll"), "");
            using (var key = Registry.LocalMachine.CreateSubKey(FrameworkKey))
            {
                key.SetValue("InstallRoot", Path.Combine(_dir, "Framework"));
            }
            return exe;
        }

        public void Dispose()
        {
            // The false argument lets the call pass when a test never created the key or has
            // already removed it.
            Registry.LocalMachine.DeleteSubKeyTree(FrameworkKey, false);
            Registry.LocalMachine.DeleteSubKeyTree(SmartClientKey, false);
            // The link to / is deleted on its own before the folder is removed recursively.
            File.Delete(Path.Combine(_dir, "\""));
            Directory.Delete(_dir, true);
        }

        [Fact]
        public void ConsoleInstallerRemovesTheOldProductsAndTheShortcut()
        {
            var exe = Copy(Built("NewCatalogue.Desktop.Setup.ConsoleInstaller", "NewCatalogue.Desktop.Setup.ConsoleInstaller.exe"), "run/installer.exe");
            Copy(Built("stubs/WindowsTools/MsiExec", "MsiExec.exe"), "run/MsiExec.exe");
            // Copied beside the installer in its working folder; the run below passes the scratch
            // start menu folder in SHELL32_FOLDER_22.
            Copy(Path.Combine(Root, "stubs/WindowsTools/shell32/bin/libshell32.so"), "run/libshell32.so");
            var shortcut = Path.Combine(_dir, "startmenu/Programs/TalnoVia.online Desktop Edition/Information & support.lnk");
            Directory.CreateDirectory(Path.GetDirectoryName(shortcut));
            File.WriteAllText(shortcut, "");

            var result = Run(exe, "", Path.Combine(_dir, "run"), ("SHELL32_FOLDER_22", Path.Combine(_dir, "startmenu")));

            Assert.Equal(0, result.exitCode);
            Assert.False(File.Exists(shortcut));
            var removed = Path.Combine(_dir, "run/removed");
            // Reads the records afresh on each call; a missing folder means none were written.
            Func<string[]> records = () => Directory.Exists(removed) ? Directory.GetFiles(removed).Select(File.ReadAllText).ToArray() : new string[0];
            // The second word of each record is a product code. The codes are sorted so the order
            // in which the records were written does not matter.
            Assert.Equal(new[] { "{22BA2BC3-D4AB-45CD-A447-FA6466DB7FE6}", "{2C4CC258-BDE0-4399-B6CB-FAB9ECEDB2D6}", "{7E2E21A3-94F3-46BE-B993-F8312A6EFC14}",
                                 "{B2EF0CA3-791E-4311-A630-1EDED3035D34}", "{F8095EAF-1B53-4EBE-B658-858F207F958C}" },
                         records().Select(x => x.Split(' ')[1]).OrderBy(x => x));
            Assert.All(records(), x => Assert.EndsWith("quietly without restart" + Environment.NewLine, x));

            // a second run finds no shortcut and still ends normally
            Assert.Equal(0, Run(exe, "", Path.Combine(_dir, "run"), ("SHELL32_FOLDER_22", Path.Combine(_dir, "startmenu"))).exitCode);
        }

        [Fact]
        public void InstallUnregistersTheOldPartsThenRegisters()
        {
            var exe = InstallInstrumentation();
            var result = Run(exe, "", _dir);

            Assert.Equal(0, result.exitCode);
            // The tool writes logfile.txt into its own setup folder.
            var log = File.ReadAllText(Path.Combine(_dir, "setup/logfile.txt"));
            Assert.StartsWith("installation", log);
            Assert.Contains("/register /codebase", log);
            // no classic install: the first RegAsm call unregisters the NewCatalogue part
            var dll = Path.Combine(_dir, "setup/TalnoVia.online Desktop Edition Com.dll");
            // The setup folder has no NewCatalogue.Desktop.Com.dll, so that unregister call fails.
            // The tool then unregisters the desktop COM library and registers it again with
            // codebase.
            Assert.Equal(new[] { "failed /unregister " + Path.Combine(_dir, "setup/NewCatalogue.Desktop.Com.dll"), "/unregister " + dll, "/register /codebase " + dll },
                         Calls("Framework/v4.0.30319"));
            // Both servers are unregistered twice before being registered.
            Assert.Equal(new[] { "NCCom1Wrapper.exe unregistered", "NCCom2Wrapper.exe unregistered", "NCCom1Wrapper.exe unregistered", "NCCom2Wrapper.exe unregistered",
                                 "NCCom1Wrapper.exe registered", "NCCom2Wrapper.exe registered" }, Calls("setup"));
        }

        [Fact]
        public void InstallFindsAClassicInstallOnlyWithItsProgram()
        {
            var exe = InstallInstrumentation();
            var classic = Path.Combine(_dir, "classic");
            // Backslash names place the servers under classic/Programm and add the links that the
            // quoted Windows paths need.
            SelfRegisteringServer("classic", "Programm\\prjkatalogax.exe");
            SelfRegisteringServer("classic", "Programm\\CEDComWrapper.exe");
            File.WriteAllText(Path.Combine(classic, "Programm/prjKatalogAXNET.dll"), "");
            using (var key = Registry.LocalMachine.CreateSubKey(SmartClientKey))
            {
                key.SetValue("PathProg", classic);
            }
            Run(exe, "", _dir);
            // Without Net.exe in the program folder, the earlier installation is ignored: the
            // first RegAsm call is still for the setup folder, and no classic server is called.
            Assert.StartsWith("failed /unregister " + Path.Combine(_dir, "setup"), Calls("Framework/v4.0.30319").First());
            Assert.Empty(Calls("classic/Programm"));

            // Clearing the log lets First see only the second run's calls.
            File.Delete(Path.Combine(_dir, "Framework/v4.0.30319/calls.log"));
            File.WriteAllText(Path.Combine(classic, "Programm/Net.exe"), "");
            Assert.Equal(0, Run(exe, "", _dir).exitCode);
            // The path keeps the backslash the tool built it with, as RegAsm received it.
            Assert.Equal("/unregister " + Path.Combine(classic, "Programm\\prjKatalogAXNET.dll"), Calls("Framework/v4.0.30319").First());
            Assert.Equal(new[] { "prjkatalogax.exe unregistered", "CEDComWrapper.exe unregistered" }, Calls("classic/Programm"));
        }

        [Fact]
        public void UninstallOnlyForExactlyU()
        {
            var exe = InstallInstrumentation();
            // Exactly "u" uninstalls: one unregister of the library, one per server, and no
            // register.
            Assert.Equal(0, Run(exe, "u", _dir).exitCode);
            Assert.StartsWith("uninstallation", File.ReadAllText(Path.Combine(_dir, "setup/logfile.txt")));
            Assert.Equal(new[] { "/unregister " + Path.Combine(_dir, "setup/TalnoVia.online Desktop Edition Com.dll") }, Calls("Framework/v4.0.30319"));
            Assert.Equal(new[] { "NCCom1Wrapper.exe unregistered", "NCCom2Wrapper.exe unregistered" }, Calls("setup"));

            // Uppercase "U" runs an install instead, ending with a register call.
            Run(exe, "U", _dir);
            Assert.StartsWith("/register /codebase", Calls("Framework/v4.0.30319").Last());
            // The log is appended to, and a dash line separates the new run from the old one.
            Assert.Contains("-" + Environment.NewLine + "installation", File.ReadAllText(Path.Combine(_dir, "setup/logfile.txt")));
        }

        [Fact]
        public void MissingFrameworkKeyIsRefused()
        {
            var exe = InstallInstrumentation();
            // Without the framework key the tool stops before calling RegAsm and exits with a
            // non-zero code, printing its message to the output.
            Registry.LocalMachine.DeleteSubKeyTree(FrameworkKey);
            var result = Run(exe, "u", _dir);
            Assert.NotEqual(0, result.exitCode);
            Assert.Contains("Registry-Schlüssel wurde nicht gefunden!", result.output);
            Assert.Empty(Calls("Framework/v4.0.30319"));
        }
    }
}
