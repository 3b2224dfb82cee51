/*
 * Static helpers that turn loose values into numbers, typed values and string arrays, and that
 * shape text: capitals, splitting, a web request's query string and an enum's Description. The
 * conversions use the invariant culture, so a value reads the same whatever the user's locale.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Web;

namespace Shareable
{
    /// <summary>
    /// Conversion and text helpers shared by the DAOs, services and page helpers.
    /// </summary>
    internal static class Methods
    {
        public static string[] convertToStringArray(int[] values)
        {
            return Array.ConvertAll(values, value => value.ToString(CultureInfo.InvariantCulture));
        }

        public static T convertToType<T>(object value)
        {
            // null and DBNull give default(T), which is 0 for numbers and null for reference
            // types; other values go through Convert.ChangeType and throw when they don't convert.
            if (value == null || value is DBNull) return default(T);
            return (T)Convert.ChangeType(value, typeof(T), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A date is given as its ticks.
        /// </summary>
        public static long convertToLong(object value)
        {
            if (value is DateTime) return ((DateTime)value).Ticks;
            // Anything else goes through Convert.ToInt64, so null gives 0.
            return Convert.ToInt64(value, CultureInfo.InvariantCulture);
        }

        public static int convertToInteger(string value)
        {
            int result;
            // Unlike parseInt, bad or null text gives 0 rather than an exception: "12a" gives 0.
            return int.TryParse(value, out result) ? result : 0;
        }

        public static int parseInt(string value)
        {
            // Surrounding whitespace is trimmed first, so " 42 " gives 42; null or non-numeric
            // text throws.
            return int.Parse(value.Trim(), CultureInfo.InvariantCulture);
        }

        public static string[] split(string text, string separator)
        {
            // StringSplitOptions.None keeps empty pieces: "a,,b" split on "," gives three items,
            // the middle one empty.
            return text.Split(new string[] { separator }, StringSplitOptions.None);
        }

        public static string getQueryString(string key)
        {
            // Needs a current web request; a key that is not in the query string gives null.
            return HttpContext.Current.Request.QueryString[key];
        }

        public static string getUpperFirst(string value)
        {
            if (String.IsNullOrEmpty(value)) return value;
            return Char.ToUpper(value[0]) + value.Substring(1);
        }

        public static string getCapitalizeWords(string value)
        {
            if (String.IsNullOrEmpty(value)) return value;
            char[] chars = value.ToCharArray();
            for (int i = 0; i < chars.Length; i++)
            {
                // Only a letter after whitespace is raised, and the rest are left as they are:
                // "hello wORLD" gives "Hello WORLD".
                if (i == 0 || Char.IsWhiteSpace(chars[i - 1])) chars[i] = Char.ToUpper(chars[i]);
            }
            return new string(chars);
        }

        public static string getEnumDescription(Enum value)
        {
            var field = value.GetType().GetField(value.ToString());
            // field is null when the value names no single member, as with a combined flags value
            // or an undefined number, and then the enum's own text is used.
            var attribute = field == null ? null : field.GetCustomAttributes(typeof(DescriptionAttribute), false).Cast<DescriptionAttribute>().FirstOrDefault();
            return attribute == null ? value.ToString() : attribute.Description;
        }
    }
}
