namespace Shareable.domain
{
    using System.ComponentModel;

    public static class Enums
    {
        /// <summary>
        /// Explicit values, with UNKNOWN = 0 as the default when no kind is set.
        /// </summary>
        public enum DatabaseType
        {
            UNKNOWN = 0,
            MYSQL = 1,
            MSACCESS = 2,
            ORACLE = 3,
            SQL = 4,
            ODBC = 5,
            SQLITE = 6
        }
        /// <summary>
        /// The Description text is the lookup key for each entry, not the member name.
        /// </summary>
        public enum GetSoftKey
        {
            [Description("url_special_thanks")]
            URL_SPECIAL_THANKS,

            [Description("url_tutorial_software")]
            URL_TUTORIAL_SOFTWARE

        }
        /// <summary>
        /// The Description repeats the numeric value as text, so both forms stay in step.
        /// </summary>
        internal enum Activate
        {

            [Description("1")]
            YES = 1,
        }
        internal enum ApiProvider
        {
            [Description("2")]
            EXTERNAL = 2,
        }
    }

}
