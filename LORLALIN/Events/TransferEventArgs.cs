/*
 * Data for a transfer report: the start time, the total byte count and the bytes moved so far, all
 * fixed at construction. Unlike the other event data classes it does not derive from EventArgs.
 */
namespace LORLALIN.Events
{
    using System;

    public class TransferEventArgs
    {
        #region Properties

        public DateTime StartTimestamp { get; protected set; }

        public Int64 TotalBytes { get; protected set; }

        public Int64 TransferredBytes { get; protected set; }

        #endregion Properties

        #region Constructors

        public TransferEventArgs(DateTime startTimestamp, Int64 totalBytes, Int64 transferredBytes)
        {
            StartTimestamp = startTimestamp;
            TotalBytes = totalBytes;
            TransferredBytes = transferredBytes;
        }

        #endregion Constructors
    }
}
