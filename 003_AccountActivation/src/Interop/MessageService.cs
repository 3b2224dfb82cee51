/*
 * WinForms helpers: a Yes/No confirmation, a wait that keeps windows responsive, and a null test.
 */
using System;
using System.Windows.Forms;

namespace Interop
{
    public static class MessageService
    {
        public static bool Confirm(string message, string title)
        {
            return MessageBox.Show(message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        /// <summary>
        /// Waits the given seconds while the windows go on being drawn.
        /// </summary>
        public static void Delay(int seconds)
        {
            // Loops to the UTC deadline, with DoEvents handling window messages; zero or negative
            // seconds return at once.
            DateTime end = DateTime.UtcNow.AddSeconds(seconds);
            while (DateTime.UtcNow < end)
            {
                Application.DoEvents();
            }
        }

        /// <summary>
        /// As an extension method, it can be called on a null reference.
        /// </summary>
        public static bool IsNull(this object value)
        {
            return value == null;
        }
    }
}
