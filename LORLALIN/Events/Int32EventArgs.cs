/*
 * Event data that carries one Int32 given to the constructor; only this class and its subclasses
 * can change it afterwards.
 */
namespace LORLALIN.Events
{
    using System;

    public class Int32EventArgs : EventArgs
    {
        #region Properties

        public Int32 Value { get; protected set; }

        #endregion Properties

        #region Constructors

        public Int32EventArgs(Int32 value)
        {
            Value = value;
        }

        #endregion Constructors
    }
}
