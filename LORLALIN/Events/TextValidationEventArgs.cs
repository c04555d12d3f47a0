/*
 * Event data for validating a piece of text: the text is fixed, while handlers set IsValid and
 * ErrorMessage.
 */
namespace LORLALIN.Events
{
    using System;

    public class TextValidationEventArgs : EventArgs
    {
        #region Properties

        public string Text { get; protected set; }

        public bool IsValid { get; set; }

        public string ErrorMessage { get; set; }

        #endregion Properties

        #region Constructors

        public TextValidationEventArgs(string text)
        {
            Text = text;

            // Starts valid with no message, so the text passes unless some handler marks it
            // otherwise.
            IsValid = true;
            ErrorMessage = null;
        }
        #endregion Constructors
    }
}
