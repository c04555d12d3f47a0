using System;

namespace LORLALIN
{
    /// <summary>
    /// Date description.
    /// </summary>
    public sealed class DatePart
    {
        /// <summary>
        /// Gets or sets year.
        /// </summary>
        public short Year { get; set; }

        /// <summary>
        /// Gets or sets month.
        /// </summary>
        public byte Month { get; set; }

        /// <summary>
        /// Gets or sets day.
        /// </summary>
        public byte? Day { get; set; }

        /// <summary>
        /// Gets or sets validity.
        /// </summary>
        public bool IsValid { get; set; }

        /// <summary>
        /// Initialized new instance of class DatePart.
        /// </summary>
        /// <param name="year">Year.</param>
        /// <param name="month">Month.</param>
        /// <param name="day">Day (optional).</param>
        public DatePart(short year, byte month, byte? day = null)
        {
            Year = year;
            Month = month;
            Day = day;
            IsValid = true;
        }

        /// <summary>
        /// Initialized new instance of class DatePart.
        /// </summary>
        /// <param name="value">initial string value with format YYYYMMDD.</param>
        public DatePart(string value)
        {
            // Only the length is checked. Any other length, including null or empty input, leaves
            // Year and Month at zero and Day null, with the part marked invalid.
            if (value != null && (value.Length == 6 || value.Length == 8))
            {
                // The first four characters are taken as the year; text that is not numeric makes
                // Convert throw a FormatException.
                Year = Convert.ToInt16(value.Substring(0, 4));
                // Month is not range-checked, so "202413" parses, and ToDateTime then throws for
                // it.
                Month = Convert.ToByte(value.Substring(4, 2));
                if (value.Length == 8)
                {
                    // A day is only set for 8-character input; "20240315" gives year 2024, month 3
                    // and day 15.
                    Day = Convert.ToByte(value.Substring(6, 2));
                }
                IsValid = true;
            }
            else
            {
                IsValid = false;
            }
        }

        /// <summary>
        /// Initialized new instance of class DatePart.
        /// </summary>
        /// <param name="value">DateTime value.</param>
        public DatePart(DateTime value)
        {
            // The casts do not lose data, because DateTime years run from 1 to 9999 and months and
            // days fit in a byte.
            Year = (short)value.Year;
            Month = (byte)value.Month;
            Day = (byte)value.Day;
            IsValid = true;
        }

        /// <summary>
        /// Initialized new instance of class DatePart.
        /// </summary>
        /// <param name="value">integer value (YYYYMMDD).</param>
        public DatePart(int value) : this(value.ToString()) { }

        /// <summary>
        /// Create DatePart from string value (YYYYMMDD).
        /// </summary>
        /// <param name="value">string value (YYYYMMDD).</param>
        /// <returns>DatePart instance from string value (YYYYMMDD).</returns>
        public static DatePart FromString(string value)
        {
            return new DatePart(value);
        }

        /// <summary>
        /// Create DatePart from DateTime value.
        /// </summary>
        /// <param name="value">DateTime value.</param>
        /// <returns>DatePart instance from DateTime value.</returns>
        public static DatePart FromDateTime(DateTime value)
        {
            return new DatePart(value);
        }

        /// <summary>
        /// Create DatePart from Integer32 value (YYYYMMDD).
        /// </summary>
        /// <param name="value">Integer32 value (YYYYMMDD).</param>
        /// <returns>DatePart instance from Integer32 value (YYYYMMDD).</returns>
        public static DatePart FromInt32(int value)
        {
            return new DatePart(value);
        }

        /// <summary>
        /// Convert to DateTime.
        /// </summary>
        /// <returns>A DateTime instance.</returns>
        public DateTime ToDateTime()
        {
            // A part with only a month maps to the first day of that month; the DateTime
            // constructor throws if the parts are not a real date.
            return new DateTime(Year, Month, Day.GetValueOrDefault(1));
        }

        public override string ToString()
        {
            // An invalid part formats as an empty string instead of throwing.
            if (IsValid)
            {
                if (Day == null)
                {
                    // Year and Monty
                    return string.Format("{0}/{1}", Month, Year);
                }
                else
                {
                    // Year, Month and Day
                    return ToDateTime().ToShortDateString();
                }
            }
            return "";
        }

        /// <summary>
        /// Convert to short string (YYYYMM or YYYYMMDD).
        /// </summary>
        /// <param name="ignoreDay">Leave out the day.</param>
        /// <returns>A short string, or an empty string if not valid.</returns>
        public string ToShortString(bool ignoreDay = false)
        {
            if (IsValid)
            {
                // ignoreDay turns a day value into a month value, so 20240315 is written "202403".
                if (Day == null || ignoreDay)
                {
                    // Year and Monty
                    return string.Format("{0:0000}{1:00}", Year, Month);
                }
                else
                {
                    // Year, Month and Day
                    return string.Format("{0:0000}{1:00}{2:00}", Year, Month, Day);
                }
            }
            return "";
        }
    }
}
