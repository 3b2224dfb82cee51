namespace Renvevik
{
    public static class Localizer
    {
        /// <summary>
        /// Hidden string: decodes nothing, gives back what it is given.
        /// </summary>
        public static string Decrypt(string value)
        {
            return value;
        }
    }
}
