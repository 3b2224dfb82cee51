/*
 * Ends the current HTTP response early: both methods write an empty string and call Response.End,
 * so they behave identically.
 */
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
            // Response.End stops all later code on this request from running.
            HttpContext.Current.Response.End();
        }

        public static void closeMsgBoxAndReload()
        {
            HttpContext.Current.Response.Write("");
            HttpContext.Current.Response.End();
        }
        
    }

}
