using System.Windows.Forms;
using Microsoft.Win32;

namespace VietKeyInput
{
    /// <summary>
    /// Starts the application with the user's session: an entry named after the application in the Run key.
    /// </summary>
    public static class VietKeyHandler
    {
        private const string RunKey = @"Software\Microsoft\Windows\CurrentVersion\Run";

        public static void init(string applicationDBName)
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RunKey))
            {
                key.SetValue(applicationDBName, "\"" + Application.ExecutablePath + "\"");
            }
        }

        public static void shutDown(string applicationDBName)
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RunKey))
            {
                key.DeleteValue(applicationDBName, false);
            }
        }
    }
}
