/*
 * Hosts a web page for editing the name, email and note given to the constructor, which joins them
 * into edit_url. Load titles the window and keeps it on top, Shown navigates the browser there,
 * and closing asks for confirmation: yes runs the page's saveToWeb script, no cancels the close.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Interop;

namespace AccountActivation
{
    public class DocumentForm : Form
    {
        string edit_url = "";
        private IContainer components;
        private WebBrowser webBrowser1;

        public DocumentForm(string name, string email, string note)
        {
            edit_url = "";
            components = null;
            // Joins the three values in order with the literal pieces between them; string.Concat
            // treats a null value as empty.
            edit_url = string.Concat(new string[] { edit_url, "", name, "", email, "", note });
            InitializeComponent();
        }

        void Control_Load(object sender, System.EventArgs e)
        {
            this.Text = "Edit tracking info";
            webBrowser1.DocumentText = "";
            ShowInTaskbar = true;
            TopMost = true;
        }

        void Control_Shown(object sender, EventArgs e)
        {
            webBrowser1.Navigate(edit_url);
        }

        void Control_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (MessageService.Confirm("Cancel", ""))
            {
                webBrowser1.Document.InvokeScript("saveToWeb");
            }
            else { e.Cancel = true; }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.webBrowser1 = new WebBrowser();
            this.SuspendLayout();
            // 
            // webBrowser1
            // 
            this.webBrowser1.Dock = DockStyle.Fill;
            this.webBrowser1.IsWebBrowserContextMenuEnabled = false;
            this.webBrowser1.Location = new Point(0, 0);
            this.webBrowser1.MinimumSize = new Size(20, 20);
            this.webBrowser1.Name = "";
            this.webBrowser1.ScriptErrorsSuppressed = true;
            this.webBrowser1.Size = new Size(534, 337);
            this.webBrowser1.TabIndex = 1;
            // 
            // DocumentForm
            // 
            this.AutoScaleDimensions = new SizeF(7f, 16f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(534, 337);
            this.Controls.Add(this.webBrowser1);
            this.Font = new Font("", 9.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.Margin = new Padding(3, 4, 3, 4);
            this.MaximizeBox = false;
            this.Name = "";
            this.Text = "";
            this.FormClosing += new FormClosingEventHandler(this.Control_FormClosing);
            this.Load += new EventHandler(this.Control_Load);
            this.Shown += new EventHandler(this.Control_Shown);
            this.ResumeLayout(false);
        }
    }
}
