/*
 * Thin wrappers over System.IO.File that check whether a path exists and write a whole text file.
 */
using System.IO;

namespace Shareable.utils
{
    public static class FileManager
    {
        public static bool Exists(string filename)
        {
            return File.Exists(filename);
        }

        public static void WriteText(string filename, string text)
        {
            File.WriteAllText(filename, text);
        }
    }
}
