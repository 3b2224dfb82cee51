/*
 * Computes paging values for a list: the page count and the 1-based item range shown on a given
 * page.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace Shareable
{
    public static class PageBar
    {
        public static void initPage(int totalItems, int numItemsPerPage, int currentPage, out int totalPages, out int startNum, out int endNum)
        {
            // Example: 25 items, 10 per page gives 3 pages; page 3 yields start 21, end 30 clamped
            // to 25.
            totalPages = (int)Math.Ceiling((double)totalItems/(double)numItemsPerPage);
            
            
            startNum = currentPage * numItemsPerPage - numItemsPerPage + 1;
            endNum = currentPage * numItemsPerPage;

            bool resetStartNum = startNum < 0;
            if (resetStartNum)
            {
                startNum = 1;
            }

            bool resetEndNum = endNum > totalItems;
            if (resetEndNum)
            {
                endNum = totalItems;
            }

            // With zero items, or a page past the end, start is pulled back to totalItems.
            bool resetStartNumToLast = startNum > totalItems;
            if (resetStartNumToLast)
            {
                startNum = totalItems;
            }

        }


    }
}
