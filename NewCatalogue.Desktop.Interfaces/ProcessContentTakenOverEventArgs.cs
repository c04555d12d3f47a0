/*
 * Event data for ProcessContentTakenOver: the constructor stores the content and two transfer
 * options in get-only properties, so they can't be reassigned afterwards.
 */
using NewCatalogue.Desktop.Interfaces.DataStructures;
using System;

namespace NewCatalogue.Desktop.Interfaces
{
    public class ProcessContentTakenOverEventArgs : EventArgs
    {
        public ProcessContentTakenOverEventArgs(ProcessContent processContent, bool transferZeroValues, bool addWorksNumbersToDescriptions)
        {
            // There is no null check, so NCProcessContent is null if the caller passes null.
            NCProcessContent = processContent;
            TransferZeroValues = transferZeroValues;
            AddWorksNumbersToDescriptions = addWorksNumbersToDescriptions;
        }

        public ProcessContent NCProcessContent { get; }

        public bool TransferZeroValues { get; }

        public bool AddWorksNumbersToDescriptions { get; }
    }
}
