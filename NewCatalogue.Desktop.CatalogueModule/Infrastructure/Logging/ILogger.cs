/*
 * Contract for logging plain messages, exceptions tagged with the name of the failing function,
 * and function calls with their caller and parameters.
 */
using System;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging
{
    public interface ILogger
    {
        void LogMessage(string message);
        void LogException(string calledFunction, Exception exception);
        void LogFunctionCall(string callingClass, string calledFunction, string callingParameters);
    }
}
