using System;
using System.Linq;

namespace LORLALIN
{
    /// <summary>
    /// Period description.
    /// </summary>
    public sealed class Period
    {
        /// <summary>
        /// Gets or sets start date.
        /// </summary>
        public DatePart From { get; set; }

        /// <summary>
        /// Gets or sets end date.
        /// </summary>
        public DatePart Until { get; set; }

        /// <summary>
        /// Initialized new instance of Period class.
        /// </summary>
        /// <param name="from">Start date.</param>
        /// <param name="until">End date.</param>
        public Period(DatePart from, DatePart until)
        {
            // Neither side is checked: either end can be null or an invalid DatePart, and From is
            // not required to come before Until.
            From = from;
            Until = until;
        }

        /// <summary>
        /// Initialized new instance of Period class.
        /// </summary>
        /// <param name="from">Start date.</param>
        /// <param name="until">End date.</param>
        public Period(string from, string until)
        {
            // An input that is not 6 or 8 characters long gives an invalid DatePart and does not
            // throw; digits that cannot be parsed do throw.
            From = new DatePart(from);
            Until = new DatePart(until);
        }

        /// <summary>
        /// Initialized new instance of Period class.
        /// </summary>
        /// <param name="from">Start date.</param>
        /// <param name="until">End date.</param>
        public Period(DateTime from, DateTime until)
        {
            From = new DatePart(from);
            Until = new DatePart(until);
        }

        /// <summary>
        /// Initialized new instance of Period class.
        /// </summary>
        /// <param name="from">Start date.</param>
        /// <param name="until">End date.</param>
        public Period(int from, int until)
        {
            // The integers go through their decimal string form, so 202403 is read as a month and
            // 20240315 as a day.
            From = new DatePart(from);
            Until = new DatePart(until);
        }

        /// <summary>
        /// A missing end leaves the dash in place, so "3/2024-" is an open end and "-3/2024" an
        /// open start; when both ends are missing the text is empty.
        /// </summary>
        public override string ToString()
        {
            var result = "";
            if (From == null)
            {
                if (Until == null)
                {
                    // If From is N/A (null) and Until also N/A (null)
                    result = "";
                }
                else
                {
                    // If From is N/A (null) but Until exists
                    result = "-" + Until.ToString();
                }
            }
            else
            {
                if (Until == null)
                {
                    // If From is exists and Until is N/A (null)
                    result = From.ToString() + "-";
                }
                else
                {
                    // If From is exists and Until also exists
                    result = From.ToString() + "-" + Until.ToString();
                }
            }
            return result;
        }
    }
}
