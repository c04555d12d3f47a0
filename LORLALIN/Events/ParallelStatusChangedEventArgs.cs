/*
 * Progress event data tagged with the index of the task that reported it; range, position and
 * message go to ProgressEventArgs, and the index is fixed after construction.
 */
namespace LORLALIN.Events
{
    using System;

    public sealed class ParallelStatusChangedEventArgs : ProgressEventArgs
    {
        #region Properties

        public Int32 TaskIndex { get; private set; }

        #endregion Properties

        #region Constructors

        public ParallelStatusChangedEventArgs(Int32 taskIndex, Int32 minimum, Int32 maximum, Int32 current, string message) : base(minimum, maximum, current, message)
        {
            TaskIndex = taskIndex;
        }

        #endregion Constructors
    }
}
