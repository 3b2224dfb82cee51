/*
 * Edits an HTML string in an embedded browser page that exposes getvalue and setvalue scripts. The
 * string passed in is kept in input; Load sizes the window, loads a blank page and pushes input
 * into it, and Shown pushes it again after a delay. Save copies the page's HTML back into input, a
 * confirmed Cancel sets it to null, and callers read the result through GetHtml once the form
 * closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Interop;
using App.Storage;
using Renvevik.Common;

namespace AccountActivation
{
    public class HtmlEditorForm : Form
    {
        private WebBrowser wb;
        private ToolStrip toolStrip1;
        private ToolStripButton btnSave;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton btnCancel;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripButton btnUploadFile;
        string input = "";
        private IContainer components = null;

        public HtmlEditorForm(string html)
        {
            input = html;
            InitializeComponent();
        }

        /// <summary>
        /// Khởi tạo trình duyệt web chứa source editor
        /// </summary>
        public void LoadDocument()
        {
            wb.Url = new Uri("about:blank");
            // Pumps the message loop until the page finishes loading, so the script calls that
            // follow have a document; other queued events can run during this wait.
            while (wb.ReadyState != WebBrowserReadyState.Complete)
                Application.DoEvents();
        }

        /// <summary>
        /// Gán hoặc lấy giá trị đoạn mã html tại trình duyệt web
        /// </summary>
        public string DocumentHtml
        {
            get
            {
                string html = string.Empty;
                if (wb.Document != null)
                {
                    object data = wb.Document.InvokeScript("getvalue");
                    // Yields null if the script returns something other than a string; stays empty
                    // when there is no document.
                    html = data as string;
                }
                return html;
            }
            set
            {
                // With no document there is no script to call, so the value is dropped.
                if (wb.Document.IsNull())
                    return;
                wb.Document.InvokeScript("setvalue", new object[] { value });
            }
        }

        private void HtmlEditorForm_Load(object sender, EventArgs e)
        {
            //Cân chỉnh kích thước khung màn hình
            this.Height = 580;
            this.Width = 900;
            LoadDocument();
            DocumentHtml = input;
        }

        /// <summary>
        /// Lấy lại dữ liệu html
        /// </summary>
        /// <returns>string</returns>
        public string GetHtml()
        {
            // Example: after Save this is the edited HTML, after a confirmed Cancel it is null,
            // and after closing any other way it is still the HTML given to the constructor.
            return input;
        }

        private void HtmlEditorForm_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (!MessageService.Confirm("Are you sure?", "Warning"))
                return;
            // Null tells GetHtml callers the edit was abandoned.
            input = null;
            Close();
        }

        private void ShowDocument(object sender, EventArgs e)
        {
            DocumentHtml = input;
        }

        private void HtmlEditorForm_Shown(object sender, EventArgs e)
        {
            MessageService.Delay(3);
            ShowDocument(null, null);
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            this.input = DocumentHtml;
            Close();
        }

        private void btnUploadFile_Click(object sender, EventArgs e)
        {
            string uploadUrl = ScriptHelper.Format(ScriptHelper.Resolve(""), "");
            string toPath = ScriptHelper.Format(ScriptHelper.Resolve(""), "");
            DialogService.ShowUploadDialog(uploadUrl, toPath, true);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(HtmlEditorForm));
            this.wb = new WebBrowser();
            this.toolStrip1 = new ToolStrip();
            this.btnUploadFile = new ToolStripButton();
            this.toolStripSeparator2 = new ToolStripSeparator();
            this.btnSave = new ToolStripButton();
            this.toolStripSeparator1 = new ToolStripSeparator();
            this.btnCancel = new ToolStripButton();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // wb
            // 
            this.wb.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.wb.Location = new Point(4, 27);
            this.wb.MinimumSize = new Size(20, 20);
            this.wb.Name = "";
            this.wb.Size = new Size(673, 355);
            this.wb.TabIndex = 0;
            this.wb.Url = new Uri("", UriKind.Relative);
            // 
            // toolStrip1
            // 
            this.toolStrip1.Font = new Font("", 11.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.toolStrip1.Items.AddRange(new ToolStripItem[] { this.btnUploadFile, this.toolStripSeparator2, this.btnSave, this.toolStripSeparator1, this.btnCancel });
            this.toolStrip1.Location = new Point(0, 0);
            this.toolStrip1.Name = "";
            this.toolStrip1.Size = new Size(677, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "";
            // 
            // btnUploadFile
            // 
            this.btnUploadFile.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.btnUploadFile.Image = (Image)resources.GetObject("");
            this.btnUploadFile.ImageTransparentColor = Color.Magenta;
            this.btnUploadFile.Name = "";
            this.btnUploadFile.Size = new Size(84, 22);
            this.btnUploadFile.Text = "";
            this.btnUploadFile.Click += new EventHandler(this.btnUploadFile_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "";
            this.toolStripSeparator2.Size = new Size(6, 25);
            // 
            // btnSave
            // 
            this.btnSave.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.btnSave.Image = (Image)resources.GetObject("");
            this.btnSave.ImageTransparentColor = Color.Magenta;
            this.btnSave.Name = "";
            this.btnSave.Size = new Size(45, 22);
            this.btnSave.Text = "";
            this.btnSave.Click += new EventHandler(this.btnSave_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "";
            this.toolStripSeparator1.Size = new Size(6, 25);
            // 
            // btnCancel
            // 
            this.btnCancel.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.btnCancel.Image = (Image)resources.GetObject("");
            this.btnCancel.ImageTransparentColor = Color.Magenta;
            this.btnCancel.Name = "";
            this.btnCancel.Size = new Size(58, 22);
            this.btnCancel.Text = "";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // HtmlEditorForm
            // 
            this.AutoScaleDimensions = new SizeF(8f, 17f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(677, 382);
            this.Controls.Add(this.toolStrip1);
            this.Controls.Add(this.wb);
            this.Font = new Font("", 11.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.Margin = new Padding(4);
            this.MinimizeBox = false;
            this.Name = "";
            this.ShowIcon = false;
            this.Text = "";
            this.FormClosing += new FormClosingEventHandler(this.HtmlEditorForm_FormClosing);
            this.Load += new EventHandler(this.HtmlEditorForm_Load);
            this.Shown += new EventHandler(this.HtmlEditorForm_Shown);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
