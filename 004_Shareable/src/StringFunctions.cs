/*
 * VB-style left, right, mid and replace helpers wrapping String methods; out-of-range arguments
 * throw as Substring does.
 */
namespace Shareable
{
	internal static class StringFunctions
	{
		public static string left(string param, int length)
		{
			return param.Substring(0, length);
		}
		public static string replace(string param, string oldText, string newText)
		{
			return param.Replace(oldText, newText);
		}
		public static string right(string param, int length)
		{
			// right takes the last length characters: right("abcdef", 2) starts at index 4 and
			// returns "ef".
			return param.Substring(param.Length - length, length);
		}
		public static string mid(string param, int startIndex, int length)
		{
			return param.Substring(startIndex, length);
		}
        public static string mid(string param, int startIndex)
        {
            return param.Substring(startIndex);
        }
	}
}
