/*
 * Tests Shareable.domain helpers: page numbering, word capitalisation, sorting by named
 * properties, status codes and cookie helpers. The cookie test copies every DLL from the test
 * folder into a temporary site's bin. An ASP.NET application domain can then load PageHost and run
 * it across the domain boundary, and the test compares the single string Run returns.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Web;
using Shareable.domain;
using Xunit;

namespace Shareable.Tests
{
    public class HelperTests
    {
        [Fact]
        public void PagesGiveFirstAndLastItemNumbers()
        {
            int totalPages, startNum, endNum;
            // 25 items at 10 a page give 3 pages; page 3 holds items 21 to 25, and page 5 gives
            // the same numbers, as if it were page 3.
            PageBar.initPage(25, 10, 3, out totalPages, out startNum, out endNum);
            Assert.Equal(new[] { 3, 21, 25 }, new[] { totalPages, startNum, endNum });
            PageBar.initPage(25, 10, 5, out totalPages, out startNum, out endNum);
            Assert.Equal(new[] { 3, 25, 25 }, new[] { totalPages, startNum, endNum });

            // Items, page 9 and size 10: page 9 lies past the 3 pages and ends on page 3, which
            // holds the last five items.
            var paging = new CMPaging<int>(Enumerable.Range(1, 25).ToArray(), 9, 10);
            Assert.Equal(new[] { 3, 3, 21, 25 }, new[] { paging.getNumPages(), paging.getCurrentPage(), paging.getNumStart(), paging.getNumEnd() });
            Assert.Equal(new[] { 21, 22, 23, 24, 25 }, paging.getItems());
        }

        [Fact]
        public void WordsAreCapitalized()
        {
            // The double space is kept and each word after it is still capitalised.
            Assert.Equal("Hello World  Again", PHP.ucwords("hello world  again"));
            Assert.Equal("Hello world", PHP.ucfirst("hello world"));
        }

        public class Person
        {
            public string name { get; set; }
            public int age { get; set; }
        }

        [Fact]
        public void ObjectsAreSortedByNamedProperties()
        {
            var people = new[] {
                new Person { name = "b", age = 1 }, new Person { name = "a", age = 1 }, new Person { name = "c", age = 2 } };
            // Age is sorted descending (true), then name ascending (false): c with age 2 comes
            // first, then a before b.
            Array.Sort(people, new ObjectComparer(new[] { "age", "name" }, new[] { true, false }));
            Assert.Equal("cab", people[0].name + people[1].name + people[2].name);
            // With one name and no flags the sort is ascending.
            Array.Sort(people, new ObjectComparer("name"));
            Assert.Equal("abc", people[0].name + people[1].name + people[2].name);
        }

        [Fact]
        public void StatusRecordsTheDescriptionOfItsCode()
        {
            var result = new WSResult();
            // ERROR sets the status text "error" and the code 500.
            result.setStatus(WSStatusCode.ERROR);
            Assert.Equal("error", result.getStatus());
            Assert.Equal(500, result.statusCode);
        }

        /// <summary>
        /// The page's host part: runs in an ASP.NET application domain with one request of its own.
        /// </summary>
        public class PageHost : MarshalByRefObject
        {
            /// <summary>
            /// Builds an HttpContext around a SimpleWorkerRequest that writes to output, then uses
            /// the cookie helpers on its request and response.
            /// </summary>
            public string Run()
            {
                var output = new StringWriter();
                HttpContext.Current = new HttpContext(new System.Web.Hosting.SimpleWorkerRequest("page.aspx", "", output));
                // Added to the request directly, so getCookieValue and its integer form both read
                // 42.
                HttpContext.Current.Request.Cookies.Add(new HttpCookie("count", "42"));
                string read = CookieService.getCookieValue("count") + "," + CookieService.getCookieValueAsInteger("count");
                CookieService.setCookie("user", "ann", 2);
                HttpCookie cookie = HttpContext.Current.Response.Cookies["user"];
                string set = cookie.Value + "," + (cookie.Expires > DateTime.Now.AddDays(1));
                CookieService.removeCookie("user");
                // Removal leaves the cookie in the response with an expiry already past.
                string removed = (HttpContext.Current.Response.Cookies["user"].Expires < DateTime.Now).ToString();
                // the script texts are hidden literals: the page is ended with nothing more written
                try { UI.closeAndReloadPage(); } catch (System.Threading.ThreadAbortException) { System.Threading.Thread.ResetAbort(); }
                // The output part is expected to be empty after closeAndReloadPage.
                return read + ";" + set + ";" + removed + ";" + output;
            }
        }

        [Fact]
        public void CookiesAreSetReadAndRemovedOnThePage()
        {
            // A fresh temporary folder with a bin directory serves as the site root.
            string site = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(Path.Combine(site, "bin"));
            foreach (string dll in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
                File.Copy(dll, Path.Combine(site, "bin", Path.GetFileName(dll)));
            // CreateApplicationHost returns a proxy to a PageHost living in the new domain.
            var host = (PageHost)System.Web.Hosting.ApplicationHost.CreateApplicationHost(typeof(PageHost), "/", site);
            Assert.Equal("42,42;ann,True;True;", host.Run());
        }
    }
}
