/*
 * Creates a new FileLogger on each call, taking the log path and the per-call logging switch from
 * the module's settings.
 */
using NewCatalogue.Desktop.CatalogueModule.Properties;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging
{
    public class LoggerFactory
    {
        public static ILogger CreateLogger()
        {
            return new FileLogger(Settings.Default.GetLogFileLocation(), Settings.Default.LogEveryFunctionCall);
        }
    }
}
