using System.Drawing;
using System.Windows.Forms;

namespace Renvevik
{
    public static class Functions
    {
        /// <summary>
        /// Lets the user pick a colour, starting from the current one; gives the current one back on Cancel.
        /// </summary>
        public static Color GetColor(Color current)
        {
            using (ColorDialog dialog = new ColorDialog())
            {
                dialog.Color = current;
                return dialog.ShowDialog() == DialogResult.OK ? dialog.Color : current;
            }
        }
    }
}
