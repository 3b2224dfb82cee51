using System;
using System.Drawing;
using System.Windows.Forms;
using App.Storage;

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
            foreach (string caption in buttons.Length == 0 ? new[] { "OK" } : buttons)
            {
                Button button = new Button();
                button.Text = caption;
                button.Click += this.OnButtonClick;
                this.pnlButtons.Controls.Add(button);
            }
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.pnlButtons);
        }

        protected string Pressed { get; private set; }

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

    public class ActivationForm3 : SimpleForm
    {
        public ActivationForm3() : base("Activate " + Application.ProductName) { }
    }

    public class InfoForm : SimpleForm
    {
        public InfoForm() : base(Application.ProductName + " " + Application.ProductVersion) { }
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

        private void OnShown(object sender, EventArgs e)
        {
            string newVersion;
            if (this.cancelled)
            {
                this.Close();
            }
            else if (DialogService.GetDataContext().CheckForNewVersion(this.currentName, this.applicationDBName, out newVersion))
            {
                this.lblMessage.Text = string.IsNullOrEmpty(this.customMessage) ? "A new version is available: " + newVersion : this.customMessage;
            }
            else if (this.silentMode)
            {
                this.Close();
            }
            else
            {
                this.lblMessage.Text = "This is the latest version.";
            }
        }
    }
}
