using System;
using System.IO;
using System.Text.RegularExpressions;

namespace Shareable.utils
{
    public static class Utilities
    {
        /// <summary>
        /// The application's folder shared by all users (made when missing), ending with a separator.
        /// </summary>
        public static string GetPubFolder(string appDbName)
        {
            string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), appDbName);
            Directory.CreateDirectory(folder);
            return folder + Path.DirectorySeparatorChar;
        }

        /// <summary>
        /// The control name part for a property: its words joined, each with a capital ("first_name" gives "FirstName").
        /// </summary>
        public static string GetControlName(string propertyName)
        {
            return string.Join("", GetWords(propertyName));
        }

        /// <summary>
        /// The header for a column: its words apart, each with a capital ("firstName" gives "First Name").
        /// </summary>
        public static string GetLabel(string columnName)
        {
            return string.Join(" ", GetWords(columnName));
        }

        private static string[] GetWords(string name)
        {
            string spaced = Regex.Replace(name, "([a-z0-9])([A-Z])", "$1 $2");
            string[] words = spaced.Split(new[] { ' ', '_', '-' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < words.Length; i++)
            {
                words[i] = char.ToUpper(words[i][0]) + words[i].Substring(1);
            }
            return words;
        }
    }
}
