using System.Drawing;

namespace Renvevik.WinForm.Properties
{
    /// <summary>
    /// Images of the text editor's bold, italic and underline buttons: blank placeholders.
    /// </summary>
    internal static class Resources
    {
        internal static Bitmap ImageFirst { get { return new Bitmap(16, 16); } }

        internal static Bitmap ImageSecond { get { return new Bitmap(16, 16); } }

        internal static Bitmap ImageThird { get { return new Bitmap(16, 16); } }
    }
}
