/*
 * Reads loosely typed values, such as database cells, turning null and DBNull into a default:
 * empty text, false or 0.
 */
using System;

namespace Shareable.utils
{
    public static class Utility
    {
        public static string GetString(object value)
        {
            return value == null || value is DBNull ? "" : Convert.ToString(value);
        }

        public static bool GetBool(object value)
        {
            // Other values go through Convert.ToBoolean, so text must read "true" or "false".
            return value != null && !(value is DBNull) && Convert.ToBoolean(value);
        }

        public static int GetInt(object value)
        {
            return value == null || value is DBNull ? 0 : Convert.ToInt32(value);
        }
    }
}
