/*
 * Event data holding one ProgressDesc, either passed in ready-made or built from a minimum,
 * maximum, current value and text.
 */
namespace LORLALIN.Events
{
    using System;

    public class ProgressEventArgs : EventArgs
    {
        #region Properties

        public ProgressDesc Progress { get; protected set; }

        #endregion Properties

        #region Constructors

        public ProgressEventArgs(ProgressDesc desc)
        {
            Progress = desc;
        }

        /// <summary>
        /// The shorter constructors chain to the four-argument one, with current defaulting to
        /// minimum and text to null; for example (0, 10, "Copying") gives current 0.
        /// </summary>
        public ProgressEventArgs(int minimum, int maximum) : this(minimum, maximum, minimum, null) { }
        public ProgressEventArgs(int minimum, int maximum, int current) : this(minimum, maximum, current, null) { }
        public ProgressEventArgs(int minimum, int maximum, string text) : this(minimum, maximum, minimum, text) { }
        public ProgressEventArgs(int minimum, int maximum, int current, string text)
        {
            Progress = new ProgressDesc(minimum, maximum, current, text);
        }

        #endregion Constructors
    }
}
