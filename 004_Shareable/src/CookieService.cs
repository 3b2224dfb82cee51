/*
 * Reads and writes cookies on the current request and response via HttpContext.Current, so every
 * call needs an active HTTP request.
 */
using System;
using System.Web;

namespace Shareable
{
    public static class CookieService
    {
        public static string getCookieValue(string key)
        {
            string value = "";
            HttpCookie cookie = getCookie(key);
            bool exists = cookie != null;
            if (exists) value = cookie.Value;
            return value;
        }
        private static HttpCookie getCookie(string key) {
            HttpCookie result = null;
            result = new HttpCookie(key);
            bool exists = result != null;
            // Returns the request cookie, or null when the request has none under this key.
            if (exists) result = HttpContext.Current.Request.Cookies[key];
            return result;
        }
        public static void setCookie(string key, string value) {
            setCookie(key, value, 0);
        }
        public static void setCookie(string key, string value, int expirationDays) {
            // Removing first keeps only one outgoing cookie with this key.
            HttpContext.Current.Response.Cookies.Remove(key);
            HttpCookie cookie = new HttpCookie(key);
            cookie.Value = value;
            // Zero leaves Expires unset, giving a session cookie.
            bool expires = expirationDays != 0;
            if (expires) {
                cookie.Expires = DateTime.Now.AddDays(expirationDays);
            }
            HttpContext.Current.Response.Cookies.Add(cookie);
        }
        public static void removeCookie(string key) {
            // A date ten days in the past makes the browser delete the cookie.
            setCookie(key, "", -10);
        }
        public static int getCookieValueAsInteger(string key) {
            return Methods.convertToInteger(getCookieValue(key));
        }
    }
}
