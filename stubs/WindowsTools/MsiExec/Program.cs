// Stand-in for the Windows Installer's MsiExec.exe (Windows-only). It takes
// "/X{product code} /qn /norestart", records the product as removed (a file named by its code in
// the folder "removed" beside itself) and prints it; any other command line is refused with exit
// code 1639 (invalid command line). Like Windows Installer it runs one installation at a time: while
// one is running (a lock file beside itself, held for the 200 ms an uninstall takes here), another
// start ends with 1618 (another installation is already in progress) and records nothing.
using System;
using System.IO;
using System.Linq;
using System.Threading;

internal static class Program
{
    private static int Main(string[] args)
    {
        var remove = args.FirstOrDefault(a => a.StartsWith("/X", StringComparison.OrdinalIgnoreCase));
        if (remove == null || remove.Length < 3)
        {
            Console.WriteLine("MsiExec: invalid command line: " + string.Join(" ", args));
            return 1639;
        }
        FileStream running;
        try
        {
            running = new FileStream(Path.Combine(Beside(), "MsiExec.running"), FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose);
        }
        catch (IOException)
        {
            Console.WriteLine("MsiExec: another installation is already in progress");
            return 1618;
        }
        using (running)
        {
            Thread.Sleep(200);
            var line = "removed " + remove.Substring(2) + (args.Contains("/qn") ? " quietly" : "") + (args.Contains("/norestart") ? " without restart" : "");
            var removed = Directory.CreateDirectory(Path.Combine(Beside(), "removed"));
            File.WriteAllText(Path.Combine(removed.FullName, remove.Substring(2)), line + Environment.NewLine);
            Console.WriteLine(line);
        }
        return 0;
    }

    // The folder of this file; started through a Windows path ("...\\MsiExec.exe"), the backslashes
    // are separators too.
    private static string Beside() =>
        Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location.Replace('\\', '/'));
}
