/*
 * Event data that carries one Exception given to the constructor; only this class and its
 * subclasses can change it afterwards.
 */
namespace LORLALIN.Events
{
    using System;

    public class ExceptionEventArgs : EventArgs
    {
        #region Properties

        public Exception Value { get; protected set; }

        #endregion Properties

        #region Constructors

        public ExceptionEventArgs(Exception value)
        {
            Value = value;
        }

        #endregion Constructors
    }
}
