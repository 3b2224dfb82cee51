using System.Windows.Forms;
using Microsoft.Win32;

namespace AccountActivation
{
    /// <summary>
    /// Starts the application with the user's session: an entry named after the application in the Run key.
    /// </summary>
    public static class AutoStart
    {
        private const string RunKey = @"Software\Microsoft\Windows\CurrentVersion\Run";

        public static void Enable(string applicationDBName)
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RunKey))
            {
                key.SetValue(applicationDBName, "\"" + Application.ExecutablePath + "\"");
            }
        }

        public static void Disable(string applicationDBName)
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RunKey))
            {
                key.DeleteValue(applicationDBName, false);
            }
        }
    }
}
