using System;
using System.Text;

namespace LORLALIN
{
    /// <summary>
    ///	Provide safe-conversion methods between two types. 
    /// </summary>
    public static class SafeConvert
    {
        #region ToType based on System.Convert

        /// <summary>
        /// Converts the specified object to a Boolean.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Boolean</returns>
        public static Boolean ToBoolean(Object value, Boolean defaultValue = default)
        {
            // Boolean.TryParse already accepts "true" and "false" in any case; the switch below
            // adds the numeric and yes/no/on/off forms.
            Boolean result;
            var stringValue = ToString(value);
            if (!Boolean.TryParse(stringValue, out result))
            {
                if (!String.IsNullOrEmpty(stringValue))
                {
                    // ToLower uses the current culture, and surrounding whitespace is not trimmed,
                    // so " yes" falls through to the default.
                    switch (stringValue.ToLower())
                    {
                        case "1":
                        case "yes":
                        case "on":
                        case "true":
                            result = true;
                            break;
                        case "0":
                        case "no":
                        case "off":
                        case "false":
                            result = false;
                            break;
                        default:
                            result = defaultValue;
                            break;
                    }
                }
                else
                {
                    // Null input and an empty string both give defaultValue.
                    result = defaultValue;
                }
            }
            return result;
        }

        /// <summary>
        /// Converts the specified object to a Byte.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Byte instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Byte ToByte(Object value, Byte defaultValue = default)
        {
            Byte result;
            // Every value, including numbers that are already typed, goes through its string form,
            // so a value out of range, such as 300 for a Byte, gives defaultValue instead of
            // wrapping.
            if (!Byte.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified string representation of a Unicode character to its Unicode character equivalent.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Unicode character equivalent to the sole character in value, or defaultValue if the conversion fails.</returns>
        public static Char ToChar(Object value, Char defaultValue = default)
        {
            Char result;
            // Char.TryParse only succeeds on a string of exactly one character.
            if (!Char.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified object to a Decimal.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <param name="decimalSeparator">Specify the decimal separator if value is a string, leave null for automatic detection.</param>
        /// <returns>A Decimal number that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Decimal ToDecimal(Object value, Decimal defaultValue = default, String decimalSeparator = null)
        {
            Decimal result;
            // The separator is first turned into the culture's own one, then parsing uses the
            // current culture's number rules.
            if (!Decimal.TryParse(ToNumericString(value, decimalSeparator), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified object to a Double.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <param name="decimalSeparator">Specify the decimal separator if value is a string, leave null for automatic detection.</param>
        /// <returns>A Double instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Double ToDouble(Object value, Double defaultValue = default, String decimalSeparator = null)
        {
            Double result;
            if (!Double.TryParse(ToNumericString(value, decimalSeparator), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an Int16.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Int16 instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Int16 ToInt16(Object value, Int16 defaultValue = default)
        {
            Int16 result;
            // Integer parsing rejects fractional text, so 3.5 gives defaultValue instead of being
            // rounded.
            if (!Int16.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an Int32.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Int32 instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Int32 ToInt32(Object value, Int32 defaultValue = default)
        {
            Int32 result;
            if (!Int32.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an Int64.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Int64 instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Int64 ToInt64(Object value, Int64 defaultValue = default)
        {
            Int64 result;
            if (!Int64.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an SByte.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A SByte instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static SByte ToSByte(Object value, SByte defaultValue = default)
        {
            SByte result;
            if (!SByte.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to a Single floating-point number.
        /// </summary>
        /// <param name="value">The string representation of the number to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <param name="decimalSeparator">Specify the decimal separator if value is a string, leave null for automatic detection.</param>
        /// <returns>A Single floating-point number that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Single ToSingle(Object value, Single defaultValue = default, String decimalSeparator = null)
        {
            Single result;
            if (!Single.TryParse(ToNumericString(value, decimalSeparator), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an UInt16.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A UInt16 instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static UInt16 ToUInt16(Object value, UInt16 defaultValue = default)
        {
            UInt16 result;
            if (!UInt16.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an UInt32.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A UInt32 instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static UInt32 ToUInt32(Object value, UInt32 defaultValue = default)
        {
            UInt32 result;
            if (!UInt32.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified value to an UInt64.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A UInt64 instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static UInt64 ToUInt64(Object value, UInt64 defaultValue = default)
        {
            UInt64 result;
            if (!UInt64.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Boolean&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;Boolean&gt;</returns>
        public static Boolean? ToNullableBoolean(Object value, Boolean? defaultValue = null)
        {
            Boolean result;
            Boolean? returns;
            var stringValue = ToString(value);
            if (Boolean.TryParse(stringValue, out result))
            {
                returns = result;
            }
            else if (!String.IsNullOrEmpty(stringValue))
            {
                switch (stringValue.ToLower())
                {
                    case "1":
                    case "yes":
                    case "on":
                    case "true":
                        returns = true;
                        break;
                    case "0":
                    case "no":
                    case "off":
                    case "false":
                        returns = false;
                        break;
                    default:
                        returns = defaultValue;
                        break;
                }
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Byte&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;Byte&gt; instance that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Byte? ToNullableByte(Object value, Byte? defaultValue = null)
        {
            Byte result;
            Byte? returns;
            if (Byte.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified string representation of a Unicode character to its Unicode character equivalent.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Unicode character equivalent to the sole character in value, or defaultValue if the conversion fails.</returns>
        public static Char? ToNullableChar(Object value, Char? defaultValue = null)
        {
            Char result;
            Char? returns;
            if (Char.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Decimal&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <param name="decimalSeparator">Specify the decimal separator if value is a string, leave null for automatic detection.</param>
        /// <returns>A Nullable&lt;Decimal&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Decimal? ToNullableDecimal(Object value, Decimal? defaultValue = null, String decimalSeparator = null)
        {
            Decimal result;
            Decimal? returns;
            if (Decimal.TryParse(ToNumericString(value, decimalSeparator), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Double&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <param name="decimalSeparator">Specify the decimal separator if value is a string, leave null for automatic detection.</param>
        /// <returns>A Nullable&lt;Double&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Double? ToNullableDouble(Object value, Double? defaultValue = null, String decimalSeparator = null)
        {
            Double result;
            Double? returns;
            if (Double.TryParse(ToNumericString(value, decimalSeparator), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Int16&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;Int16&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Int16? ToNullableInt16(Object value, Int16? defaultValue = null)
        {
            Int16 result;
            Int16? returns;
            if (Int16.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Int32&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;Int32&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Int32? ToNullableInt32(Object value, Int32? defaultValue = null)
        {
            Int32 result;
            Int32? returns;
            if (Int32.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Int64&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;Int64&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Int64? ToNullableInt64(Object value, Int64? defaultValue = null)
        {
            Int64 result;
            Int64? returns;
            if (Int64.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;SByte&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;SByte&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static SByte? ToNullableSByte(Object value, SByte? defaultValue = null)
        {
            SByte result;
            SByte? returns;
            if (SByte.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;Single&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <param name="decimalSeparator">Specify the decimal separator if value is a string, leave null for automatic detection.</param>
        /// <returns>A Nullable&lt;Single&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        public static Single? ToNullableSingle(Object value, Single? defaultValue = null, String decimalSeparator = null)
        {
            Single result;
            Single? returns;
            if (Single.TryParse(ToNumericString(value, decimalSeparator), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;UInt16&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;UInt16&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static UInt16? ToNullableUInt16(Object value, UInt16? defaultValue = null)
        {
            UInt16 result;
            UInt16? returns;
            if (UInt16.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;UInt32&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;UInt32&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static UInt32? ToNullableUInt32(Object value, UInt32? defaultValue = null)
        {
            UInt32 result;
            UInt32? returns;
            if (UInt32.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Converts the specified object to a Nullable&lt;UInt64&gt;.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A Nullable&lt;UInt64&gt; that is equivalent to value, or defaultValue if value cannot be converted.</returns>
        [CLSCompliant(false)]
        public static UInt64? ToNullableUInt64(Object value, UInt64? defaultValue = null)
        {
            UInt64 result;
            UInt64? returns;
            if (UInt64.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        #endregion ToType based on System.Convert

        #region ToType(DateTime and Guid)

        /// <summary>
        /// Convert the specified value to an equivalent DateTime.
        /// </summary>
        /// <param name="value">The value to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>value as a DateTime; defaultValue if the initialization fails.</returns>
        public static DateTime ToDateTime(Object value, DateTime defaultValue)
        {
            DateTime result;
            // Parsing uses the current culture, so "03/04/2024" can give a different date on
            // different machines.
            if (!DateTime.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Convert the specified value to an equivalent Nullable&lt;DateTime&gt;.
        /// </summary>
        /// <param name="value">The value to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>Nullable&lt;value&gt; as a Nullable&lt;DateTime&gt;; defaultValue if the initialization fails.</returns>
        public static DateTime? ToDateTime(Object value, DateTime? defaultValue = null)
        {
            DateTime result;
            DateTime? returns;
            if (DateTime.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        /// <summary>
        /// Convert the specified value to an equivalent Guid.
        /// </summary>
        /// <param name="value">The value to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>value as a Guid; defaultValue if the initialization fails.</returns>
        public static Guid ToGuid(Object value, Guid defaultValue)
        {
            Guid result;
            if (!Guid.TryParse(ToString(value), out result))
            {
                result = defaultValue;
            }
            return result;
        }

        /// <summary>
        /// Convert the specified value to an equivalent Nullable&lt;Guid&gt;.
        /// </summary>
        /// <param name="value">The value to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>Nullable&lt;value&gt; as a Nullable&lt;Guid&gt;; defaultValue if the initialization fails.</returns>
        public static Guid? ToGuid(Object value, Guid? defaultValue = null)
        {
            Guid result;
            Guid? returns;
            if (Guid.TryParse(ToString(value), out result))
            {
                returns = result;
            }
            else
            {
                returns = defaultValue;
            }
            return returns;
        }

        #endregion ToType(DateTime and Guid)

        #region ToString

        /// <summary>
        /// Convert bytes to hexadecimal string.
        /// </summary>
        /// <param name="bytes">Bytes to convert.</param>
        /// <param name="addPrefix">Add 0x as prefix string.</param>
        /// <returns>Hexadecimal string.</returns>
        public static String ToHexadecimal(Byte[] bytes, Boolean addPrefix = true)
        {
            if (bytes == null) throw new ArgumentNullException(nameof(bytes));
            // The capacity covers two hex digits per byte plus the "0x" prefix.
            var result = new StringBuilder(bytes.Length * 2 + 2);
            // Each byte is inserted at the front, so the output runs from the last byte to the
            // first, a little-endian reading: bytes 01 02 give "0x0201".
            for (Int32 i = 0; i < bytes.Length; i++) result.Insert(0, bytes[i].ToString("X2"));
            // The prefix is added after the loop, so it stays in front of the reversed digits.
            if (addPrefix) result.Insert(0, "0x");
            return result.ToString();
        }

        /// <summary>
        /// Converts the value of the specified object to its equivalent System.String representation.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if value is null.</param>
        /// <param name="decimalSeparator">Specify the output decimal separator if value contains any decimal values, leave null to not replacing the decimal separator.</param>
        /// <returns>A System.String equivalent of value; otherwise, defaultValue.</returns>
        public static String ToString(Object value, String defaultValue = "", String decimalSeparator = null)
        {
            // defaultValue is used only for null input; an object whose ToString gives an empty
            // string returns that empty string.
            String result = defaultValue;
            if (value != null)
            {
                result = value.ToString();
                if (decimalSeparator != null)
                {
                    // This maps the culture's separator to the one the caller asked for;
                    // ToNumericString maps it the other way.
                    result = result.Replace(System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, decimalSeparator);
                }
            }
            return result;
        }

        /// <summary>
        /// Converts the specified object to its equivalent System.String representation with current CultureInfo setting.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="decimalSeparator">Specify the output decimal separator if value contains any decimal values, leave null to not replacing the decimal separator.</param>
        /// <returns>A System.String equivalent to the value in the current culture; otherwise, System.String.Empty.</returns>
        public static String ToNumericString(Object value, String decimalSeparator = null)
        {
            // Null becomes an empty string, which every TryParse rejects, so callers get their
            // defaultValue.
            var result = value == null ? "" : value.ToString();
            if (decimalSeparator != null)
            {
                // Replacing the separator naively means a caller's "," also hits group separators,
                // so "1,234.5" does not parse in cultures that use a dot.
                result = result.Replace(decimalSeparator, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator);
            }

            return result;
        }

        #endregion ToString

        #region Base64 encode/decode

        /// <summary>
        /// Convert the specified object from base64 encoding to an equivalent string.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>A decoded string; or defaultValue (null if not specified), if value is not base64 encoded.</returns>
        public static String FromBase64(Object value, String defaultValue = null)
        {
            String result = defaultValue;
            var source = ToString(value);
            if (!String.IsNullOrEmpty(source))
            {
                try
                {
                    // The decoded bytes are read as UTF-8; invalid sequences become replacement
                    // characters and do not raise an error.
                    result = Encoding.UTF8.GetString(Convert.FromBase64String(source));
                }
                catch
                {
                }
            }
            return result;
        }

        /// <summary>
        /// Convert the specified object to base64 encoding.
        /// </summary>
        /// <param name="value">The object to convert.</param>
        /// <param name="defaultValue">The value to return if the conversion fails.</param>
        /// <returns>An encoded string; or defaultValue (null if not specified), if value is null.</returns>
        public static String ToBase64(Object value, String defaultValue = null)
        {
            if (value != null)
            {
                // A byte array is encoded directly; any other object is first turned into a string
                // and encoded as UTF-8.
                if (value is Byte[] bytes)
                    return Convert.ToBase64String(bytes);
                else
                    return Convert.ToBase64String(Encoding.UTF8.GetBytes(ToString(value)));
            }
            else
            {
                return defaultValue;
            }
        }

        #endregion Base64 encode/decode
    }
}
