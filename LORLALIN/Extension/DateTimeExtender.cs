namespace LORLALIN.Extension
{
    using System;
    using System.Collections.Concurrent;
    using System.Linq;

    public static class DateTimeExtender
    {
        public static DateTime GetFirstOfYear(this DateTime dateTime)
        {
            return new DateTime(dateTime.Year, 1, 1);
        }

        public static DateTime GetEndOfYear(this DateTime dateTime)
        {
            // Start by getting the very last day of the year.
            DateTime lastDayOfYear = new DateTime(dateTime.Year, 12, 31);

            // Add one day, you will now be at midnight the following morning   
            lastDayOfYear = lastDayOfYear.AddDays(1);

            // Subtract one second, you will now be at midnight the night before.
            return lastDayOfYear.AddSeconds(-1);
        }

        public static DateTime GetStartOfQuarter(this DateTime dateTime)
        {
            // Start by working forward to the last month of the quarter
            DateTime workingDate = dateTime;

            while (workingDate.Month % 3 > 0)
            {
                workingDate = workingDate.AddMonths(1);
            }

            // Then go two months back to the beginning of the quarter.
            workingDate = workingDate.AddMonths(-2);

            return new DateTime(workingDate.Year, workingDate.Month, 1, 0, 0, 0);
        }

        public static DateTime GetEndOfQuarter(this DateTime dateTime)
        {
            // Start by working forward to the last month of the quarter
            DateTime workingDate = dateTime;

            while (workingDate.Month % 3 > 0)
            {
                workingDate = workingDate.AddMonths(1);
            }

            return new DateTime(workingDate.Year, workingDate.Month, DateTime.DaysInMonth(workingDate.Year, workingDate.Month), 23, 59, 59);
        }

        public static DateTime GetStartOfHalfYear(this DateTime dateTime)
        {
            if (dateTime.Month < 7)
            {
                return new DateTime(dateTime.Year, 1, 1, 0, 0, 0);
            }

            return new DateTime(dateTime.Year, 7, 1, 0, 0, 0);
        }

        public static DateTime GetEndOfHalfYear(this DateTime dateTime)
        {
            if (dateTime.Month < 7)
            {
                return new DateTime(dateTime.Year, 6, 30, 23, 59, 59);
            }

            return new DateTime(dateTime.Year, 12, 31, 23, 59, 59);
        }

        public static string GetCurrentQuarter(this DateTime dateTime)
        {
            byte quarter = 0;
            if (dateTime.Month >= 1 && dateTime.Month <= 3)
            {
                quarter = 1;
            }
            else if (dateTime.Month >= 4 && dateTime.Month <= 6)
            {
                quarter = 2;
            }
            else if (dateTime.Month >= 7 && dateTime.Month <= 9)
            {
                quarter = 3;
            }
            else if (dateTime.Month >= 10 && dateTime.Month <= 12)
            {
                quarter = 4;
            }
            return string.Format("{0}/{1}", quarter, dateTime.Year);
        }

        /// <summary>
        /// Gets first of the date's month.
        /// </summary>
        public static DateTime GetFirstOfMonth(this DateTime dateTime)
        {
            return new DateTime(dateTime.Year, dateTime.Month, 1);
        }

        /// <summary>
        /// Gets end of the date's month.
        /// </summary>
        public static DateTime GetEndOfMonth(this DateTime dateTime)
        {
            // Start by getting the first day of this month             
            DateTime firstDayOfTheMonth = GetFirstOfMonth(dateTime);

            // then you add one month.            
            firstDayOfTheMonth = firstDayOfTheMonth.AddMonths(1);

            // and subtract one second - EX. dec 31 at 11:59:59 pm ... you cant have jan 0          
            return firstDayOfTheMonth.AddSeconds(-1);
        }

        /// <summary>
        /// Get start of the day
        /// </summary>
        public static DateTime GetStartOfDay(this DateTime dateTime)
        {
            return new DateTime(dateTime.Year, dateTime.Month, dateTime.Day, 0, 0, 0);
        }

        /// <summary>
        /// Get end of the day
        /// </summary>
        public static DateTime GetEndOfDay(this DateTime dateTime)
        {
            return new DateTime(dateTime.Year, dateTime.Month, dateTime.Day, 23, 59, 59);
        }

        public static string ToShortDateString(this DateTime? dateTime)
        {
            if (dateTime == null)
            {
                return "";
            }
            return dateTime.Value.ToShortDateString();
        }

        static readonly DateTime[] _easters = new[]
        { 
            new DateTime(2015, 4, 5),
            new DateTime(2016, 3, 27),
            new DateTime(2017, 4, 16),
            new DateTime(2018, 4, 1),
            new DateTime(2019, 4, 21),
            new DateTime(2020, 4, 12),
            new DateTime(2021, 4, 4),
            new DateTime(2022, 4, 17),
            new DateTime(2023, 4, 9),
            new DateTime(2024, 3, 31),
            new DateTime(2025, 4, 20),
            new DateTime(2026, 4, 5),
            new DateTime(2027, 3, 28),
            new DateTime(2028, 4, 16),
            new DateTime(2029, 4, 1),
            new DateTime(2030, 4, 21),
        };

        public static bool IsBankHoliday(this DateTime dateTime)
        {
            DateTime easter = _easters.SingleOrDefault(d => d.Year == dateTime.Year);
            if (easter == default(DateTime))
            {
                easter = GetEasterSunday(dateTime.Year);
            }

            DateTime goodFriday = easter.AddDays(-2);
            DateTime easterMonday = easter.AddDays(1);
            DateTime ascensionDay = easter.AddDays(39);
            DateTime whitMonday = easter.AddDays(50);

            return
                dateTime.DayOfWeek == DayOfWeek.Saturday ||
                dateTime.DayOfWeek == DayOfWeek.Sunday ||
                dateTime.Month == 1 && dateTime.Day == 1 ||
                dateTime.Month == 5 && dateTime.Day == 1 ||
                dateTime.Month == 10 && dateTime.Day == 3 ||
                dateTime.Month == 12 && dateTime.Day == 25 ||
                dateTime.Month == 12 && dateTime.Day == 26 ||
                dateTime.Month == goodFriday.Month && dateTime.Day == goodFriday.Day ||
                dateTime.Month == easterMonday.Month && dateTime.Day == easterMonday.Day ||
                dateTime.Month == ascensionDay.Month && dateTime.Day == ascensionDay.Day ||
                dateTime.Month == whitMonday.Month && dateTime.Day == whitMonday.Day;
        }

        /// <summary>
        /// Easter Sunday of the Gregorian calendar, for the years that the table above leaves out.
        /// </summary>
        private static DateTime GetEasterSunday(int year)
        {
            int a = year % 19, b = year / 100, c = year % 100, g = (b - (b + 8) / 25 + 1) / 3;
            int h = (19 * a + b - b / 4 - g + 15) % 30;
            int l = (32 + 2 * (b % 4) + 2 * (c / 4) - h - c % 4) % 7;
            int m = (a + 11 * h + 22 * l) / 451;
            int month = (h + l - 7 * m + 114) / 31;
            return new DateTime(year, month, (h + l - 7 * m + 114) % 31 + 1);
        }

        public static string ToYearMonthString(this DateTime? date)
        {
            if (date == null)
            {
                return "";
            }

            return ToYearMonthString(date.Value);
        }

        public static string ToYearMonthString(this DateTime date)
        {
            return date.ToString("yyyy-MM");
        }
    }
}
