/*
 * Carries one string as event data; the constructor stores it as given, and only subclasses can
 * reassign it afterwards.
 */
namespace LORLALIN.Events
{
    using System;

    public class StringEventArgs : EventArgs
    {
        #region Properties

        public String Value { get; protected set; }

        #endregion Properties

        #region Constructors

        public StringEventArgs(String value)
        {
            Value = value;
        }

        #endregion Constructors
    }
}
