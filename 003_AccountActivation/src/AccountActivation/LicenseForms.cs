/*
 * Builds small WinForms dialogs on one base. SimpleForm shows a message above a row of buttons,
 * records the caption of the button clicked, then closes. FieldForm adds a table of labelled text
 * boxes; when OK closes it, their values go to an overridable Submit, and a non-null result keeps
 * the dialog open and replaces the message. LoginForm and ActivationForm override Submit to call
 * the membership and licence services through HttpServiceUtility, and keep the User that comes
 * back. UpdateCheckForm runs its version check from the Shown event, after any RequestCancel.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using App.Storage;
using Renvevik.Membership.domain;
using Shareable.domain;
using Shareable.services.ws;
using Shareable.utils;

namespace AccountActivation
{
    /// <summary>
    /// The plain windows that LicenseManager opens: a message and the buttons that close them.
    /// </summary>
    public class SimpleForm : Form
    {
        protected Label lblMessage = new Label();
        protected FlowLayoutPanel pnlButtons = new FlowLayoutPanel();

        public SimpleForm(string message, params string[] buttons)
        {
            this.Text = DialogService.GetUserFullName();
            this.ClientSize = new Size(360, 120);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.lblMessage.Dock = DockStyle.Fill;
            this.lblMessage.Padding = new Padding(10);
            this.lblMessage.Text = message;
            this.pnlButtons.Dock = DockStyle.Bottom;
            this.pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            this.pnlButtons.Height = 36;
            // With no captions given, a single OK button is made. With RightToLeft flow the first
            // caption sits rightmost, so ("Cancel", "OK") shows OK to the left of Cancel.
            foreach (string caption in buttons.Length == 0 ? new[] { "OK" } : buttons)
            {
                Button button = new Button();
                button.Text = caption;
                button.Click += this.OnButtonClick;
                this.pnlButtons.Controls.Add(button);
            }
            // Docking runs in reverse collection order, so the panel added last takes the bottom
            // strip first and the label fills the rest.
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.pnlButtons);
        }

        /// <summary>
        /// Caption of the button that closed the form; it stays null when the form is closed any
        /// other way, such as by the window's close box.
        /// </summary>
        protected string Pressed { get; set; }

        private void OnButtonClick(object sender, EventArgs e)
        {
            this.Pressed = ((Button)sender).Text;
            this.Close();
        }
    }

    public class ApplicationForm : SimpleForm
    {
        public ApplicationForm(int applicationId) : base("Application #" + applicationId) { }
    }

    public class MainForm : SimpleForm
    {
        public MainForm() : base(Application.ProductName) { }
    }

    /// <summary>
    /// A dialog of named text fields. OK hands them to Submit, which closes it when it succeeds, or gives the message
    /// to show while it stays open.
    /// </summary>
    public class FieldForm : SimpleForm
    {
        private readonly TableLayoutPanel table = new TableLayoutPanel();

        /// <summary>
        /// values must be at least as long as fields, since values[i] is read for each field. Each
        /// field name becomes the TextBox's Name, which GetValues uses as the key.
        /// </summary>
        public FieldForm(string message, string[] fields, string[] values, params string[] buttons) : base(message, buttons)
        {
            this.lblMessage.Dock = DockStyle.Top;
            this.lblMessage.Height = 50;
            this.table.Dock = DockStyle.Fill;
            this.table.ColumnCount = 2;
            for (int i = 0; i < fields.Length; i++)
            {
                this.table.Controls.Add(new Label { Text = Utilities.GetLabel(fields[i]), AutoSize = true }, 0, i);
                // Only a field named exactly "password" is masked.
                this.table.Controls.Add(new TextBox { Name = fields[i], Text = values[i], Width = 200, UseSystemPasswordChar = fields[i] == "password" }, 1, i);
            }
            this.Controls.Add(this.table);
            // Moving the table to the front makes it dock last, so it fills the space between the
            // top label and the button row.
            this.table.BringToFront();
            // Height grows by 30 per field: two fields give 100 + 60 = 160.
            this.ClientSize = new Size(360, 100 + 30 * fields.Length);
        }

        public string Answer
        {
            get { return this.Pressed; }
        }

        public Dictionary<string, string> GetValues()
        {
            // Duplicate field names make ToDictionary throw ArgumentException.
            return this.table.Controls.OfType<TextBox>().ToDictionary(box => box.Name, box => box.Text);
        }

        protected virtual string Submit(Dictionary<string, string> values)
        {
            return null;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Submit runs only for OK; Cancel, Register or the close box close the form without
            // it.
            string error = this.Pressed == "OK" ? this.Submit(this.GetValues()) : null;
            if (error != null)
            {
                this.lblMessage.Text = error;
                // Clearing Pressed stops a later close by another route from reporting OK through
                // Answer.
                this.Pressed = null;
                e.Cancel = true;
            }
            base.OnFormClosing(e);
        }
    }

    /// <summary>
    /// Sign-in: the user name and password go to the sign-in service; a refusal is shown and the dialog stays open.
    /// </summary>
    public class LoginForm : FieldForm
    {
        private readonly string internetError;

        public LoginForm(string description, bool allowRegister, string defaultUsername, string defaultPassword, string internetError)
            : base(description, new[] { "username", "password" }, new[] { defaultUsername, defaultPassword }, allowRegister ? new[] { "Cancel", "Register", "OK" } : new[] { "Cancel", "OK" })
        {
            this.internetError = internetError;
        }

        public User SignedIn { get; private set; }

        protected override string Submit(Dictionary<string, string> values)
        {
            string message = "";
            try
            {
                this.SignedIn = HttpServiceUtility.RequestResult_ProtectedServices<User>(null, ref message, "", 30, "membership", "login", new object[] { values["username"], values["password"] });
            }
            catch (WebException)
            {
                // A network failure shows internetError, with each $appName replaced by the
                // application's name.
                return this.internetError.Replace("$appName", DialogService.GetUserFullName());
            }
            // The service fills message by reference. A null user with any message, even an empty
            // one, is a refusal, since only a null result lets the dialog close.
            return this.SignedIn == null ? message : null;
        }
    }

    /// <summary>
    /// Activation of the application for a user with an order id and serial key, sent to the licence service.
    /// </summary>
    public class ActivationForm : FieldForm
    {
        private readonly User user;
        private readonly string applicationName;
        private readonly bool isPro;

        /// <summary>
        /// The parameterless form is filled in from the stored registration, or with empty strings
        /// when none is stored.
        /// </summary>
        public ActivationForm()
            : this(DialogService.CurrentUser, Application.ProductName, DialogService.IsProfessional(), StoredField(reg => reg.orderId), StoredField(reg => reg.serialKey)) { }

        public ActivationForm(User user, string applicationName, bool isPro, string orderId, string serialKey)
            : base("Activate " + applicationName, new[] { "orderId", "serialKey" }, new[] { orderId, serialKey }, "Cancel", "OK")
        {
            this.user = user;
            this.applicationName = applicationName;
            this.isPro = isPro;
        }

        public User Activated { get; private set; }

        private static string StoredField(Func<AppReg, string> field)
        {
            AppReg appReg = DialogService.GetDataContext().GetAppReg();
            return appReg == null ? "" : field(appReg);
        }

        protected override string Submit(Dictionary<string, string> values)
        {
            string message = "";
            // Arguments go to the licence service in this order: user name ("" without a user),
            // application name, Professional flag, order id, serial key.
            object[] args = { this.user == null ? "" : this.user.username, this.applicationName, this.isPro, values["orderId"], values["serialKey"] };
            try
            {
                this.Activated = HttpServiceUtility.RequestResult_ProtectedServices<User>(null, ref message, "", 30, "license", "activate", args);
            }
            catch (WebException ex)
            {
                // Unlike LoginForm, a network failure shows the exception's own message.
                return ex.Message;
            }
            return this.Activated == null ? message : null;
        }
    }

    /// <summary>
    /// The signed-in user's profile.
    /// </summary>
    public class InfoForm : SimpleForm
    {
        public InfoForm() : base(Describe(DialogService.CurrentUser)) { }

        private static string Describe(User user)
        {
            // The user name comes first, then the full name in brackets, with the email on a
            // second line.
            return user == null ? "Not signed in." : user.username + " (" + user.firstName + " " + user.lastName + ")\n" + user.email;
        }
    }

    public class OptionsForm : SimpleForm
    {
        public OptionsForm() : base("Options of " + Application.ProductName) { }
    }

    public class UnregisterForm : SimpleForm
    {
        public UnregisterForm() : base("Remove the registration of " + Application.ProductName + "?", "No", "Yes") { }

        public bool GetResult()
        {
            // True only when Yes was clicked; closing the window any other way answers No.
            return this.Pressed == "Yes";
        }
    }

    /// <summary>
    /// Looks for a newer version of the application when shown, unless cancelled first.
    /// </summary>
    public class UpdateCheckForm : SimpleForm
    {
        private readonly string currentName;
        private readonly string applicationDBName;
        private readonly bool silentMode;
        private readonly string customMessage;
        /// <summary>
        /// Set by RequestCancel and read once, when the form is first shown.
        /// </summary>
        private bool cancelled;

        public UpdateCheckForm(string currentName, string applicationDBName, bool silentMode, string customMessage) : base("Looking for a new version...")
        {
            this.currentName = currentName;
            this.applicationDBName = applicationDBName;
            this.silentMode = silentMode;
            this.customMessage = customMessage;
            this.Shown += this.OnShown;
        }

        public void RequestCancel()
        {
            this.cancelled = true;
        }

        /// <summary>
        /// Shown fires only on first display, so the check runs once. A cancel requested before
        /// then closes the window without contacting the service.
        /// </summary>
        private void OnShown(object sender, EventArgs e)
        {
            string newVersion;
            if (this.cancelled)
            {
                this.Close();
            }
            else if (DialogService.GetDataContext().CheckForNewVersion(this.currentName, this.applicationDBName, out newVersion))
            {
                // A non-empty customMessage replaces the default text that names the version.
                this.lblMessage.Text = string.IsNullOrEmpty(this.customMessage) ? "A new version is available: " + newVersion : this.customMessage;
            }
            else if (this.silentMode)
            {
                // CheckForNewVersion also returns false when the request fails or a version
                // doesn't parse. Those failures close the window here in silent mode, or read as
                // the latest version otherwise.
                this.Close();
            }
            else
            {
                this.lblMessage.Text = "This is the latest version.";
            }
        }
    }
}
