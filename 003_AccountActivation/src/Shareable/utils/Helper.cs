using System.Diagnostics;

namespace Shareable.utils
{
    public static class Helper
    {
        /// <summary>
        /// Opens the address in the user's web browser.
        /// </summary>
        public static void OpenUrl(string url)
        {
            Process.Start(url);
        }
    }
}
