// Stand-in for the Windows Installer's MsiExec.exe (Windows-only). It takes
// "/X{product code} /qn /norestart", records the product as removed (a file named by its code in
// the folder "removed" beside itself, so that uninstalls running at once do not collide) and
// prints it; any other command line is refused with exit code 1639 (invalid command line).
using System;
using System.IO;
using System.Linq;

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
        var line = "removed " + remove.Substring(2) + (args.Contains("/qn") ? " quietly" : "") + (args.Contains("/norestart") ? " without restart" : "");
        var removed = Directory.CreateDirectory(Path.Combine(Beside(), "removed"));
        File.WriteAllText(Path.Combine(removed.FullName, remove.Substring(2)), line + Environment.NewLine);
        Console.WriteLine(line);
        return 0;
    }

    // The folder of this file; started through a Windows path ("...\\MsiExec.exe"), the backslashes
    // are separators too.
    private static string Beside() =>
        Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location.Replace('\\', '/'));
}
