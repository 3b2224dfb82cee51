using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Licensing;

namespace AccountActivation.Tests
{
    /// <summary>
    /// Drives the part's dialogs from the test: waits until a matching form is shown, then acts on it.
    /// </summary>
    static class Ui
    {
        public static void When(string formType, Action<Form> act)
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == formType);
                if (form == null) return;
                timer.Dispose();
                try { act(form); }
                catch { form.Close(); throw; } // a failed step closes the dialog instead of leaving the test waiting
            };
            timer.Start();
        }

        public static T Find<T>(Control parent, Func<T, bool> match = null) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                if (child is T found && (match == null || match(found))) return found;
                T inner = Find(child, match);
                if (inner != null) return inner;
            }
            return null;
        }

        public static void Click(Form form, string caption)
        {
            Find<Button>(form, b => b.Text == caption).PerformClick();
        }

        public static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }

        public static bool IsOpen(string formType)
        {
            return Application.OpenForms.Cast<Form>().Any(f => f.Visible && f.GetType().Name == formType);
        }

        /// <summary>
        /// Lets the windows run until the condition holds or the time is up; tells whether it held.
        /// </summary>
        public static bool WaitFor(Func<bool> condition, int milliseconds)
        {
            DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
            while (!condition())
            {
                if (DateTime.Now > end) return false;
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
            return true;
        }

        /// <summary>
        /// Types the text into the control: one character message (WM_CHAR) a key, as the keyboard sends them.
        /// </summary>
        public static void Type(Control control, string text)
        {
            MethodInfo wndProc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic);
            foreach (char c in text)
            {
                wndProc.Invoke(control, new object[] { Message.Create(control.Handle, 0x0102, (IntPtr)c, IntPtr.Zero) });
            }
        }
    }
}
