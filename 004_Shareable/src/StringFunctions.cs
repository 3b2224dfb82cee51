namespace Shareable
{
	internal static class StringFunctions
	{
		public static string left(string param, int length)
		{
			string returnVal = param.Substring(0, length);
			return returnVal;
		}
		public static string replace(string param, string oldText, string newText)
		{
			return param.Replace(oldText, newText);
		}
		public static string right(string param, int length)
		{
			string returnVal = param.Substring(param.Length - length, length);
			return returnVal;
		}
		public static string mid(string param, int startIndex, int length)
		{
			string returnVal = param.Substring(startIndex, length);
			return returnVal;
		}
        public static string mid(string param, int startIndex)
        {
            string returnVal = param.Substring(startIndex);
            return returnVal;
        }
	}
}
