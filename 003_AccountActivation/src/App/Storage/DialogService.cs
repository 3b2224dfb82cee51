using System;
using System.Collections.Generic;
using System.Drawing;
using System.Net;
using System.Security.Cryptography;
using System.Text;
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

        /// <summary>
        /// The user signed in or saved in this run, or null.
        /// </summary>
        internal static User CurrentUser { get; private set; }

        public static string GetUserEmail()
        {
            return CurrentUser == null ? "" : CurrentUser.email;
        }

        public static string GetUserStatus()
        {
            if (CurrentUser == null)
            {
                return "";
            }
            return CurrentUser.isBanned ? "banned" : CurrentUser.isLocked ? "locked" : CurrentUser.isApproved ? "approved" : "unapproved";
        }

        /// <summary>
        /// The licence service's last answer (code) to the stored registration, or "".
        /// </summary>
        public static string GetUserToken()
        {
            Shareable.domain.AppReg appReg = GetDataContext().GetAppReg();
            return appReg == null ? "" : appReg.code;
        }

        /// <summary>
        /// A key for this application, user and machine (hex MD5 of their names).
        /// </summary>
        public static string GetAppUserKey()
        {
            using (MD5 md5 = MD5.Create())
            {
                byte[] hash = md5.ComputeHash(Encoding.UTF8.GetBytes(Environment.MachineName + "\n" + Environment.UserName + "\n" + appDbName));
                return BitConverter.ToString(hash).Replace("-", "");
            }
        }

        /// <summary>
        /// The screen's scale: its dots per inch against the usual 96.
        /// </summary>
        public static float GetUsageRatio()
        {
            using (Graphics graphics = Graphics.FromHwnd(IntPtr.Zero))
            {
                return graphics.DpiX / 96f;
            }
        }

        public static void ResetUser()
        {
            CurrentUser = null;
        }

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

        /// <summary>
        /// Asks for the registration (order id and serial key) and stores what is entered; gives it, or nothing after Cancel.
        /// </summary>
        public static Dictionary<string, string> ShowFieldDialog(bool isPro, string applicationDBName)
        {
            string title = "Register " + GetUserFullName() + (isPro ? " Professional" : "");
            using (FieldForm form = new FieldForm(title, new[] { "orderId", "serialKey" }, new[] { "", "" }, "Cancel", "OK"))
            {
                form.ShowDialog();
                if (form.Answer != "OK")
                {
                    return new Dictionary<string, string>();
                }
                GetDataContext().SaveRegistration(applicationDBName, form.GetValues());
                return form.GetValues();
            }
        }

        /// <summary>
        /// Sign-in; gives the user the sign-in service accepts, or null. Register opens the site's registration page.
        /// </summary>
        public static User ShowLoginDialog(Form parent, string description, bool allowRegister, string defaultUsername, string defaultPassword, string internetError)
        {
            using (LoginForm form = new LoginForm(description, allowRegister, defaultUsername, defaultPassword, internetError))
            {
                form.StartPosition = FormStartPosition.CenterParent;
                form.ShowDialog(parent);
                if (form.Answer == "Register")
                {
                    GetDataContext().OpenRegistrationPage();
                }
                if (form.SignedIn != null)
                {
                    CurrentUser = form.SignedIn;
                }
                return form.SignedIn;
            }
        }

        /// <summary>
        /// Activation; gives the user the licence service activates, or null.
        /// </summary>
        public static User ShowActivationDialog(User user, string applicationName, bool isPro, string orderId, string serialKey)
        {
            using (ActivationForm form = new ActivationForm(user, applicationName, isPro, orderId, serialKey))
            {
                form.StartPosition = FormStartPosition.CenterParent;
                form.ShowDialog();
                if (form.Activated != null)
                {
                    CurrentUser = form.Activated;
                }
                return form.Activated;
            }
        }

        public static void ShowTypeDialog(int typeId)
        {
            ShowPlainDialog(new SimpleForm("Type #" + typeId));
        }

        /// <summary>
        /// Signs the user out and shows the main window.
        /// </summary>
        public static void ShowMainDialog()
        {
            ResetUser();
            ShowPlainDialog(new MainForm());
        }

        /// <summary>
        /// Gives the current user (a new one if none) that name and shows it.
        /// </summary>
        public static void ShowUserDialog(string username)
        {
            CurrentUser = CurrentUser ?? new User();
            CurrentUser.username = username;
            ShowPlainDialog(new SimpleForm(username));
        }

        /// <summary>
        /// Keeps the user as the current one and shows its profile.
        /// </summary>
        public static void ShowUserProfile(string applicationName, User user)
        {
            CurrentUser = user;
            InfoForm form = new InfoForm();
            form.Text = applicationName;
            ShowPlainDialog(form);
        }

        /// <summary>
        /// Signs the user out and shows the application's start window.
        /// </summary>
        public static void ShowStartupDialog(string applicationName)
        {
            ResetUser();
            ShowPlainDialog(new SimpleForm(applicationName));
        }

        private static void ShowPlainDialog(Form form)
        {
            using (form)
            {
                form.StartPosition = FormStartPosition.CenterParent;
                form.ShowDialog();
            }
        }
    }
}
