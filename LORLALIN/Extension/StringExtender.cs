/*
 * String helpers for a numeric check, word capitalisation, removal of characters forbidden in
 * names, and truncation with an ellipsis.
 */
namespace LORLALIN.Extension
{
    using System;

    public static class StringExtender
    {
        /// <summary>
        /// Accepts only text equal to its converted number padded with leading zeros to the same
        /// length. If "007" converts to 7, "7" padded to three characters is "007" and it matches.
        /// value must not be null.
        /// </summary>
        public static bool IsNumeric(this string value)
        {
            long intValue = SafeConvert.ToInt64(value);
            return (value.Equals(intValue.ToString().PadLeft(value.Length, '0')));
        }

        /// <summary>
        /// "hELLO  wORLD" becomes "Hello World": runs of spaces collapse to one space and the
        /// trailing space is trimmed.
        /// </summary>
        public static string Capitalize(this string value)
        {
            string result = "";
            string[] words = value.Split(
                new char[] { ' ' },
                StringSplitOptions.RemoveEmptyEntries
            );
            foreach (string word in words)
            {
                result += word.Substring(0, 1).ToUpper()
                       + word.Substring(1).ToLower()
                       + " ";
            }
            return result.Trim();
        }

        public static string CleanForUseAsName(this string value)
        {
            string result = value;
            string forbiddenChars = ":\\/?*\"|<>[]";

            for (int i = 0; i < forbiddenChars.Length; i++)
            {
                var forbiddenChar = forbiddenChars[i];

                result = result.Replace(
                    forbiddenChar.ToString(),
                    ""
                );
            }

            return result;
        }

        /// <summary>
        /// When cut, the result is exactly maxLength long: "abcdefgh" with 6 gives "abc...". Null
        /// gives an empty string.
        /// </summary>
        public static string TrimToMaxLength(string value, int maxLength)
        {
            if (value == null)
            {
                return string.Empty;
            }
            if (value.Length > maxLength)
            {
                value = value.Substring(0, maxLength - 3) + "...";
            }
            return value;
        }
    }
}
