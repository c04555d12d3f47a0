/*
 * Event data that carries one Guid given to the constructor; only this class and its subclasses
 * can change it.
 */
namespace LORLALIN.Events
{
    using System;

    public class GuidEventArgs : EventArgs
    {
        #region Properties

        public Guid Value { get; protected set; }

        #endregion Properties

        #region Constructors

        public GuidEventArgs(Guid value)
        {
            Value = value;
        }

        #endregion Constructors
    }
}
