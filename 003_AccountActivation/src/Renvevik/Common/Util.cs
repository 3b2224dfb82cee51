using System.Windows.Forms;

namespace Renvevik.Common
{
    public static class Util
    {
        /// <summary>
        /// Gives a form the fixed look of a dialog box.
        /// </summary>
        public static void SetDialogStyle(Form form)
        {
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.MaximizeBox = false;
            form.MinimizeBox = false;
            form.ShowInTaskbar = false;
            form.StartPosition = FormStartPosition.CenterParent;
        }
    }
}
