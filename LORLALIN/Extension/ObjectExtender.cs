/*
 * Extension methods on any object that forward Base64, string and integer conversions to
 * SafeConvert, passing along the caller's default value.
 */
namespace LORLALIN.Extension
{
    using System;

    public static class ObjectExtender
    {
        public static string FromBase64(this object value, string defaultValue = null)
        {
            return SafeConvert.FromBase64(value, defaultValue);
        }

        public static string ToBase64(this object value, string defaultValue = null)
        {
            return SafeConvert.ToBase64(value, defaultValue);
        }

        public static string SafeToString(this object value, string defaultValue = null)
        {
            return SafeConvert.ToString(value, defaultValue);
        }

        public static int SafeToInt32(this object value, int defaultValue = 0)
        {
            return SafeConvert.ToInt32(value, defaultValue);
        }

        /// <summary>
        /// Unlike SafeToInt32 this calls Convert.ToInt32 directly, so a null object gives 0 and an
        /// unconvertible one throws.
        /// </summary>
        public static Int32 ToInt32(this object value)
        {
            return Convert.ToInt32(value);
        }
    }
}
