using System;
using System.Collections;
using System.Linq;
using System.Text;
using System.Security;

namespace Shareable
{
    /// <summary>
    /// Decodes strings with a repeating XOR key and caches each result, keyed by the encoded input.
    /// </summary>
    [SecuritySafeCritical]
    class StringDecoder
    {
        private static byte[] key;
        private static Hashtable cache;
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        static StringDecoder()
        {
            cache = new Hashtable();
            // placeholder key
            key = new byte[] { 0x00 };
        }
        internal static String Decode(String value)
        {
            StringBuilder builder;
            int i;
            Hashtable lockObject;
            // One lock guards both the lookup and the insert, so two threads cannot decode the
            // same value at once.
            System.Threading.Monitor.Enter(lockObject = cache);
            try
            {
                if (cache.ContainsKey(value)) return (String)(cache[value]);
                builder = new StringBuilder();
                // The key repeats over the input; with a 3-byte key, character 4 uses key[1].
                for (i = 0; i < value.Length; i++) builder.Append((char)(value[i] ^ key[i % key.Length]));
                // Later calls with the same input return this cached result without decoding
                // again.
                cache[value] = builder.ToString();
                return builder.ToString();
            }
            finally
            {
                System.Threading.Monitor.Exit(lockObject);
            }
        }
    }
}
