/*
 * Exposes PHP-style ucwords and ucfirst names that simply forward to the matching Methods string
 * helpers.
 */
namespace Shareable
{
    public static class PHP
    {
        public static string ucwords(string value)
        {
            return Methods.getCapitalizeWords(value);
        }

        public static string ucfirst(string value)
        {
            return Methods.getUpperFirst(value);
        }
    }
}
