/*
 * Checks the file logger and the dummy catalogue manager against a log file at a random temporary
 * path. The first test turns function-call logging off and then on. It then holds the logger's
 * private lock from a second thread, checks how logging calls fail while the lock is taken, and
 * checks that the logger still works once the lock is released. The second test reads back the
 * lines each manager call writes.
 */
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using NewCatalogue.Desktop.CatalogueModule;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Logging;
using Xunit;

namespace DesktopTests
{
    public class LoggingTests
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets its own path and starts
        /// with no file.
        /// </summary>
        private readonly string _log = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());

        [Fact]
        public void FunctionCallsAreLoggedOnlyWhenSwitchedOn()
        {
            new FileLogger(_log, false).LogFunctionCall("CatalogCOMInterface", "COM2 Function: SetKBA", "0603");
            // With the switch off nothing is written, not even an empty file.
            Assert.False(File.Exists(_log));
            new FileLogger(_log, true).LogFunctionCall("CatalogCOMInterface", "COM2 Function: SetKBA", "0603");
            Assert.Contains("Calling class: CatalogCOMInterface; called function:  COM2 Function: SetKBA; parameters: 0603", File.ReadAllText(_log));

            // while another thread holds the log, a call fails with its own error and the log stays usable
            var logger = new FileLogger(_log, true);
            // The lock is read by reflection so another thread can hold the same object the logger
            // waits on.
            var locker = (ReaderWriterLock)typeof(FileLogger).GetField("_locker", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(logger);
            using (var held = new ManualResetEventSlim())
            using (var done = new ManualResetEventSlim())
            {
                // ReaderWriterLock lets its owning thread take the lock again, so it must be held
                // on a separate thread to block the test thread. The release has to happen on that
                // same thread, which is why the holder waits on done.
                var holder = new Thread(() => { locker.AcquireWriterLock(1000); held.Set(); done.Wait(); locker.ReleaseWriterLock(); });
                holder.Start();
                held.Wait();
                var logged = new InvalidOperationException("cart");
                var messageError = Assert.Throws<ApplicationException>(() => logger.LogMessage("busy"));
                var exceptionError = Assert.Throws<ApplicationException>(() => logger.LogException("Export", logged));
                // The holder is freed before the message asserts, so a failed assert cannot leave
                // the thread waiting forever.
                done.Set();
                holder.Join();
                Assert.Equal("Unable to log all the incoming messages", messageError.Message);
                Assert.Equal("Unable to log all the incoming messages", exceptionError.Message);
                // LogException reports its failure with a new exception rather than passing the
                // logged one through.
                Assert.NotSame(logged, exceptionError.InnerException);
            }
            // The failed calls left the lock free, so this write goes through.
            logger.LogMessage("free again");
            Assert.Contains("free again", File.ReadAllText(_log));
        }

        [Fact]
        public void DummyManagerLogsEachCall()
        {
            var manager = new DummyCatalogueManager(true, false, _log);
            var closed = false;
            manager.ApplicationClosed += (sender, e) => closed = true;
            manager.SetKBA("0603-123");
            manager.CloseApplication();
            // TaxValue returns zero and is logged like the other calls.
            Assert.Equal(0, manager.TaxValue());
            Assert.True(closed);
            var log = File.ReadAllText(_log);
            Assert.Contains("Method: SetKBA called, parameters KBA: 0603-123.", log);
            Assert.Contains("Method: CloseApplication called", log);
            Assert.Contains("Method: TaxValue called", log);
            Assert.Throws<NotSupportedException>(() => manager.SetExtendedInterfaceData(null, null));
        }
    }
}
