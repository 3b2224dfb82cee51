using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace Shareable
{
    public static class UI
    {
        public static void closeAndReloadPage()
        {
            HttpContext.Current.Response.Write("");
            HttpContext.Current.Response.End();
        }

        public static void closeMsgBoxAndReload()
        {
            string scr = "";
            HttpContext.Current.Response.Write(scr);
            HttpContext.Current.Response.End();
        }
        
    }

}
