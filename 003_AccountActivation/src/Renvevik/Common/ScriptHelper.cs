using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace Renvevik.Common
{
    public static class ScriptHelper
    {
        private static readonly Random random = new Random();

        /// <summary>
        /// Reads back an object that WriteObject stored, with its exact types, or gives the fallback when there is no file.
        /// </summary>
        public static T ReadObject<T>(string path, T fallback)
        {
            if (!File.Exists(path))
            {
                return fallback;
            }
            using (FileStream stream = File.OpenRead(path))
            {
                return (T)new BinaryFormatter().Deserialize(stream);
            }
        }

        public static void WriteObject(object data, string path)
        {
            using (FileStream stream = File.Create(path))
            {
                new BinaryFormatter().Serialize(stream, data);
            }
        }

        /// <summary>
        /// A random whole number from min to max, both included.
        /// </summary>
        public static int RandomNumber(int min, int max)
        {
            lock (random)
            {
                return random.Next(min, max + 1);
            }
        }

        /// <summary>
        /// Puts args[0], args[1], ... in the place of &lt;arg1&gt;, &lt;arg2&gt;, ... in the template.
        /// </summary>
        public static string FormatText(string template, object[] args)
        {
            for (int i = 0; i < args.Length; i++)
            {
                template = template.Replace("<arg" + (i + 1) + ">", Convert.ToString(args[i]));
            }
            return template;
        }

        public static string Format(string format, string arg)
        {
            return string.Format(format, arg);
        }

        /// <summary>
        /// Hidden string: decodes nothing, gives back what it is given.
        /// </summary>
        public static string Resolve(string value)
        {
            return value;
        }
    }
}
