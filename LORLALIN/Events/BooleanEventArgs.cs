/*
 * Event data that carries one Boolean given to the constructor; only this class and its subclasses
 * can change it afterwards.
 */
namespace LORLALIN.Events
{
    using System;

    public class BooleanEventArgs : EventArgs
    {
        #region Properties

        public Boolean Value { get; protected set; }

        #endregion Properties

        #region Constructors

        public BooleanEventArgs(Boolean value)
        {
            Value = value;
        }

        #endregion Constructors
    }
}
