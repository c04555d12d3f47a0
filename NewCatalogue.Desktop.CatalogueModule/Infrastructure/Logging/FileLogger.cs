/*
 * Appends log entries to one text file, each entry followed by a separator of dashes between blank
 * lines. LogMessage and LogException take a writer lock with a 100 ms timeout around their two
 * appends, so entries written through the same instance do not interleave. LogFunctionCall formats
 * a line and passes it through LogMessage, but only when per-call logging was switched on at
 * construction. Any failure, a lock timeout included, reaches the caller as an
 * ApplicationException.
 */
using System;
using System.IO;
using System.Threading;

namespace NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging
{
    public class FileLogger : ILogger
    {
        /// <summary>
        /// The lock belongs to this instance, so it orders only writes made through it; separate
        /// FileLogger objects writing the same path do not wait for each other.
        /// </summary>
        private ReaderWriterLock _locker = new ReaderWriterLock();

        string _logFilePath;
        bool _logEveryFunctionCall;

        public FileLogger(string logFilePath, bool logEveryFunctionCall)
        {
            _logFilePath = logFilePath;
            _logEveryFunctionCall = logEveryFunctionCall;
        }

        public void LogMessage(string message)
        {
            try
            {
                // If the lock is not granted within 100 ms, AcquireWriterLock throws, the catch
                // below wraps that, and the message is not written.
                _locker.AcquireWriterLock(100);
                // The F specifiers drop trailing zeros of the fractional seconds, so the timestamp
                // width can vary from entry to entry.
                string messageToBeLogged = DateTime.Now.ToString("yyyy.MM.dd HH:mm:ss.FFFFFF") + ": " + message;
                File.AppendAllText(_logFilePath, messageToBeLogged);
                string delimiter = @"

----------------------------------------------------------------------------------------------------

";
                File.AppendAllText(_logFilePath, delimiter);
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Unable to log all the incoming messages", ex);
            }
            finally
            {
                // A wait that timed out holds no lock to release.
                if (_locker.IsWriterLockHeld)
                {
                    _locker.ReleaseWriterLock();
                }
            }
        }

        public void LogException(string calledFunction, Exception exception)
        {
            try
            {
                _locker.AcquireWriterLock(100);
                // This timestamp uses the current culture's default format, unlike the fixed
                // format in LogMessage. The full exception text follows after two line breaks.
                string messageToBeLogged = $"{DateTime.Now.ToString()}: Unhandled exception occurred inside function {calledFunction}. Exception details: \r\n\r\n{exception.ToString()}";
                File.AppendAllText(_logFilePath, messageToBeLogged);
                string delimiter = @"

----------------------------------------------------------------------------------------------------

";
                File.AppendAllText(_logFilePath, delimiter);
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Unable to log all the incoming messages", ex);
            }
            finally
            {
                // A wait that timed out holds no lock to release.
                if (_locker.IsWriterLockHeld)
                {
                    _locker.ReleaseWriterLock();
                }
            }
        }

        public void LogFunctionCall(string callingClass, string calledFunction, string callingParameters)
        {
            // With per-call logging off, nothing is formatted or written.
            if (!_logEveryFunctionCall)
            {
                return;
            }

            string timestamp = DateTime.Now.ToString("yyyy.MM.dd HH:mm:ss.FFFFFF");
            string messageToBeLogged = timestamp + ": Calling class: " + callingClass + "; called function:  " + calledFunction + "; parameters: " + callingParameters;
            LogMessage(messageToBeLogged);
        }
    }
}
