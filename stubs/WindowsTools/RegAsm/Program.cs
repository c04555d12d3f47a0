// Stand-in for the .NET Framework's RegAsm.exe (Windows-only, no COM here). It takes
// "/register /codebase FILE" or "/unregister FILE", records the call in calls.log beside itself
// and prints what it did; a missing assembly file is refused with exit code 100.
using System;
using System.IO;
using System.Linq;

internal static class Program
{
    private static int Main(string[] args)
    {
        var switches = new[] { "/register", "/unregister", "/codebase" };
        var file = args.LastOrDefault(a => !switches.Contains(a));
        var register = args.Contains("/register");
        if ((!register && !args.Contains("/unregister")) || file == null)
        {
            Console.WriteLine("RegAsm : error RA0000 : invalid command line: " + string.Join(" ", args));
            return 100;
        }
        if (!File.Exists(file))
        {
            Console.WriteLine("RegAsm : error RA0000 : Unable to locate input assembly '" + file + "' or one of its dependencies.");
            Record("failed " + string.Join(" ", args));
            return 100;
        }
        var codebase = args.Contains("/codebase") ? " with codebase" : "";
        Console.WriteLine((register ? "Types registered successfully: " : "Types un-registered successfully: ") + file + codebase);
        Record(string.Join(" ", args));
        return 0;
    }

    private static void Record(string line)
    {
        File.AppendAllText(Path.Combine(Beside(), "calls.log"), line + Environment.NewLine);
    }

    // The folder of this file; started through a Windows path ("...\\RegAsm.exe"), the backslashes
    // are separators too.
    private static string Beside() =>
        Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location.Replace('\\', '/'));
}
