// Stand-in for the self-registering COM executables NCCom1Wrapper.exe, NCCom2Wrapper.exe,
// prjkatalogax.exe and CEDComWrapper.exe (Windows-only COM servers): copied under each name, it
// takes /regserver or /unregserver, records the call in calls.log beside itself and prints it.
using System;
using System.IO;
using System.Reflection;

internal static class Program
{
    private static int Main(string[] args)
    {
        var name = Path.GetFileName(Assembly.GetEntryAssembly().Location);
        var command = args.Length == 1 ? args[0].ToLowerInvariant() : "";
        if (command != "/regserver" && command != "/unregserver")
        {
            Console.WriteLine(name + ": unknown command line: " + string.Join(" ", args));
            return 1;
        }
        var line = name + (command == "/regserver" ? " registered" : " unregistered");
        File.AppendAllText(Path.Combine(Beside(), "calls.log"), line + Environment.NewLine);
        Console.WriteLine(line);
        return 0;
    }

    // The folder of this file; started through a Windows path ("...\\Programm\\prjkatalogax.exe"),
    // the backslashes are separators too.
    private static string Beside() =>
        Path.GetDirectoryName(Assembly.GetEntryAssembly().Location.Replace('\\', '/'));
}
