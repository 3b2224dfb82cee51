using System;
using System.Collections.Generic;
using System.Net;
using System.Windows.Forms;
using AccountActivation;
using Licensing;
using Renvevik.Domain;
using Renvevik.Membership.domain;

namespace App.Storage
{
    /// <summary>
    /// Holds the application's flags and the LicenseManager given to SetSettings, and shows the part's dialogs.
    /// </summary>
    public static class DialogService
    {
        /// <summary>
        /// Address of the site whose relative pages the web windows and uploads go to.
        /// </summary>
        public static string SiteUrl = "http://localhost/";

        private static bool professional;
        private static bool testMode;
        private static bool timeUp;
        private static string appDbName = "";
        private static LicenseManager settings;
        private static AppDataContext dataContext;

        public static void SetProfessional(bool isPro) { professional = isPro; }

        public static bool IsProfessional() { return professional; }

        public static void SetTestMode(bool isTest) { testMode = isTest; }

        public static void SetAppDbName(string applicationDBName) { appDbName = applicationDBName; }

        public static string GetAppDbName() { return appDbName; }

        public static void SetTimeUp(bool isTimeUp) { timeUp = isTimeUp; }

        public static bool IsTimeUp() { return timeUp; }

        public static void SetSettings(LicenseManager licenseManager) { settings = licenseManager; }

        public static LicenseManager GetSettings() { return settings; }

        public static AppDataContext GetDataContext()
        {
            if (dataContext == null)
            {
                dataContext = new AppDataContext();
            }
            return dataContext;
        }

        /// <summary>
        /// The application's name, shown as the caption of the part's dialogs.
        /// </summary>
        public static string GetUserFullName()
        {
            return Application.ProductName;
        }

        public static string GetUserEmail() { throw new NotImplementedException(); }

        public static string GetUserStatus() { throw new NotImplementedException(); }

        public static string GetUserToken() { throw new NotImplementedException(); }

        public static string GetAppUserKey() { throw new NotImplementedException(); }

        public static float GetUsageRatio() { throw new NotImplementedException(); }

        public static void ResetUser() { throw new NotImplementedException(); }

        public static void ReportMessage(string message)
        {
            GetDataContext().WriteLog(message);
        }

        public static void ShowTimedMessage(string title, string message, int timeoutInSeconds)
        {
            TimedMessage popup = new TimedMessage(timeoutInSeconds * 1000, message);
            popup.Text = title;
            popup.StartPosition = FormStartPosition.CenterScreen;
            popup.Show();
        }

        public static void ShowButtonDialog(string caption, string message, string[] buttons)
        {
            using (MessageDialog dialog = new MessageDialog(caption, message, buttons))
            {
                dialog.StartPosition = FormStartPosition.CenterParent;
                dialog.ShowDialog();
            }
        }

        public static string PromptInput(string message, string defaultValue)
        {
            using (InputDialog dialog = new InputDialog(message, defaultValue))
            {
                dialog.ShowDialog();
                return dialog.GetAnswer();
            }
        }

        public static string ShowHtmlDialog(string html)
        {
            using (HtmlEditorForm editor = new HtmlEditorForm(html))
            {
                editor.ShowDialog();
                return editor.GetHtml();
            }
        }

        /// <summary>
        /// Sends a file the user picks to the site, to be stored under toPath (under a new name when isUnique).
        /// </summary>
        public static void ShowUploadDialog(string uploadUrl, string toPath, bool isUnique)
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return;
                }
                using (WebClient client = new WebClient())
                {
                    client.QueryString["path"] = toPath;
                    client.QueryString["unique"] = isUnique.ToString();
                    client.UploadFile(new Uri(new Uri(SiteUrl), uploadUrl), dialog.FileName);
                }
            }
        }

        public static void ShowWebWindow(string applicationName, string url, int width, int height, FormBorderStyle style, bool isModal)
        {
            ShowBrowser(applicationName, width, height, style, isModal, browser => browser.Navigate(new Uri(new Uri(SiteUrl), url)));
        }

        public static void ShowHtmlWindow(string applicationName, string html, int width, int height, FormBorderStyle style, bool isModal)
        {
            ShowBrowser(applicationName, width, height, style, isModal, browser => browser.DocumentText = html);
        }

        private static void ShowBrowser(string title, int width, int height, FormBorderStyle style, bool isModal, Action<WebBrowser> load)
        {
            Form window = new Form();
            window.Text = title;
            window.Size = new System.Drawing.Size(width, height);
            window.FormBorderStyle = style;
            window.StartPosition = FormStartPosition.CenterScreen;
            WebBrowser browser = new WebBrowser();
            browser.Dock = DockStyle.Fill;
            browser.ScriptErrorsSuppressed = true;
            window.Controls.Add(browser);
            load(browser);
            if (!isModal)
            {
                window.Show();
                return;
            }
            window.ShowDialog();
            window.Dispose();
        }

        public static Dictionary<string, string> ShowFieldDialog(bool isPro, string applicationDBName) { throw new NotImplementedException(); }

        public static User ShowLoginDialog(Form parent, string description, bool allowRegister, string defaultUsername, string defaultPassword, string internetError) { throw new NotImplementedException(); }

        public static User ShowActivationDialog(User user, string applicationName, bool isPro, string orderId, string serialKey) { throw new NotImplementedException(); }

        public static void ShowTypeDialog(int typeId) { throw new NotImplementedException(); }

        public static void ShowMainDialog() { throw new NotImplementedException(); }

        public static void ShowUserDialog(string username) { throw new NotImplementedException(); }

        public static void ShowUserProfile(string applicationName, User user) { throw new NotImplementedException(); }

        public static void ShowStartupDialog(string applicationName) { throw new NotImplementedException(); }
    }
}
