/*
 * A dialog for editing formatted text in a rich text box and handing the result back as RTF. The
 * constructor stores the starting text, and the Load handler puts it in the box and attaches a
 * Vietnamese key handler. The bold, italic and underline buttons flip flags kept on the form and
 * reapply all three to the selection, at the size chosen in the combo box. Submit stores the box's
 * RTF in result and Close clears it, so callers read GetSubmittedRtf only after the form has
 * closed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Renvevik;
using App.Storage;

using Net.SourceForge.Vietpad.InputMethod;


namespace AccountActivation
{
    public class TextInputForm : Form
    {
        /// <summary>
        /// Stays null until Submit is pressed, and the Close button sets it back to null.
        /// </summary>
        private string result;
        private TableLayoutPanel tableLayoutPanel;
        private Panel panel;
        private Button btnSubmit;
        private Button btnClose;
        private RichTextBox txtLanguageText;
        internal Panel pnlFont;
        private Label label1;
        private ComboBox cmbFontSize;
        internal Button btnColor;
        internal Button btnUnderline;
        internal Button btnItalic;
        internal Button btnBold;
        private Panel panel1;
        private Panel panel2;
        private System.Windows.Forms.CheckBox chkViet;
        private System.Windows.Forms.CheckBox chkMultiline;
        private System.Windows.Forms.Button btnRTF;
        /// <summary>
        /// These flags belong to the form and are never read back from the selection, so they can
        /// differ from the selected text's actual style.
        /// </summary>
        private bool isBold = false;
        private bool isItalic = false;
        private bool isUnderline = false;
        /// <summary>
        /// The constructor always replaces this initial value with its argument.
        /// </summary>
        private string defaultText = Localizer.Decrypt("");
        private int defaultSize = 10;
        private System.ComponentModel.IContainer components = null;

        public TextInputForm(string defaultText)
        {
            this.InitializeComponent();
            // The text is only stored here and is not applied until the Load handler calls
            // setTextRtf.
            this.defaultText = defaultText;
        }

        public string GetSubmittedRtf()
        {
            return this.result;
        }

        private void btnSubmit_Click(object sender, EventArgs e)
        {
            this.result = this.txtLanguageText.Rtf;
            this.Close();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.result = null;
            this.Close();
        }

        /// <summary>
        /// Treats the string as RTF markup first; if the control rejects the assignment, the raw
        /// string is shown as plain text instead.
        /// </summary>
        private void setTextRtf(string rtfText)
        {
            try
            {
                this.txtLanguageText.Rtf = rtfText;
            }
            catch
            {
                this.txtLanguageText.Text = rtfText;
            }
        }

        private void btnBold_Click(object sender, EventArgs e)
        {
            this.isBold = !(this.isBold);
            // All three flags are reapplied, not just the one that changed, so the other two
            // styles always follow their own flags.
            this.ApplyFontStyles(this.txtLanguageText, this.isBold, this.isItalic, this.isUnderline, this.getFontSize());
        }

        private void btnItalic_Click(object sender, EventArgs e)
        {
            this.isItalic = !(this.isItalic);
            this.ApplyFontStyles(this.txtLanguageText, this.isBold, this.isItalic, this.isUnderline, this.getFontSize());
        }

        private void btnUnderline_Click(object sender, EventArgs e)
        {
            this.isUnderline = !(this.isUnderline);
            this.ApplyFontStyles(this.txtLanguageText, this.isBold, this.isItalic, this.isUnderline, this.getFontSize());
        }

        /// <summary>
        /// Each style is applied in its own step, and each step rereads SelectionFont, so the final
        /// font carries all three. The family is kept and the size becomes fontSize. For example,
        /// with bold true, italic and underline false and size 10, the selection ends up bold only,
        /// at 10 points.
        /// </summary>
        public void ApplyFontStyles(RichTextBox rtb, bool bold, bool italic, bool underline, int fontSize)
        {
            FontStyle style = FontStyle.Regular;
            // SelectionFont is null when the selection spans more than one font, so the property
            // reads throw. The catch ignores this and keeps any step already applied.
            try
            {
                if (bold)
                {
                    style = rtb.SelectionFont.Style | FontStyle.Bold;
                }
                else
                {
                    style = rtb.SelectionFont.Style & ~FontStyle.Bold;
                }

                rtb.SelectionFont = new Font(rtb.SelectionFont.FontFamily, fontSize, style);

                if (italic)
                {
                    style = rtb.SelectionFont.Style | FontStyle.Italic;
                }
                else
                {
                    style = rtb.SelectionFont.Style & ~FontStyle.Italic;
                }

                rtb.SelectionFont = new Font(rtb.SelectionFont.FontFamily, fontSize, style);

                if (underline)
                {
                    style = rtb.SelectionFont.Style | FontStyle.Underline;
                }
                else
                {
                    style = rtb.SelectionFont.Style & ~FontStyle.Underline;
                }

                rtb.SelectionFont = new Font(rtb.SelectionFont.FontFamily, fontSize, style);
            }
            catch
            {
            }
        }

        private void btnColor_Click(object sender, EventArgs e)
        {
            // The button's current color is passed to Functions.GetColor, and the returned color
            // becomes both the swatch and the selection color.
            this.btnColor.BackColor = Functions.GetColor(btnColor.BackColor);
            this.txtLanguageText.SelectionColor = btnColor.BackColor;
        }

        private void cmbFontSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Only the size changes; the selection keeps its font name and style. Any failure,
                // such as a null SelectionFont, is ignored.
                this.txtLanguageText.SelectionFont = new Font(this.txtLanguageText.SelectionFont.Name, this.getFontSize(), this.txtLanguageText.SelectionFont.Style);
            }
            catch
            {
            }
        }

        /// <summary>
        /// The combo text is compared with two localized strings, giving 8 or 10. Any other text,
        /// including no selection at all, gives 12.
        /// </summary>
        private int getFontSize()
        {
            int size;
            if (cmbFontSize.Text == Localizer.Decrypt(""))
            {
                size = 8;
            }
            else if (cmbFontSize.Text == Localizer.Decrypt(""))
            {
                size = 10;
            }
            else
            {
                size = 12;
            }

            return size;
        }

        private void frmLanguageText_Load(object sender, EventArgs e)
        {
            this.setTextRtf(this.defaultText);
            // The handler is created for this rich text box, and its OnKeyPress runs on every key
            // press in the box.
            VietKeyHandler vk = new VietKeyHandler(this.txtLanguageText);

            this.txtLanguageText.KeyPress += new KeyPressEventHandler(vk.OnKeyPress);

            // The input method and the enabled flag are set through the type, not through vk. The
            // flag starts out matching the checkbox.
            Net.SourceForge.Vietpad.InputMethod.VietKeyHandler.InputMethod = Net.SourceForge.Vietpad.InputMethod.InputMethods.TELEX;
            Net.SourceForge.Vietpad.InputMethod.VietKeyHandler.ViEnabled = this.chkViet.Checked;
        }

        private void txtLanguageText_KeyPress(object sender, KeyPressEventArgs e)
        {

        }

        /// <summary>
        /// Unless Multiline is checked, a Return key press is marked as handled.
        /// </summary>
        private void frmLanguageText_KeyDown(object sender, KeyEventArgs e)
        {
            if (this.chkMultiline.Checked)
            {
                return;
            }

            if (e.KeyCode == Keys.Return)
            {
                e.Handled = true;
            }
        }

        private void chkViet_CheckedChanged(object sender, EventArgs e)
        {
            Net.SourceForge.Vietpad.InputMethod.VietKeyHandler.ViEnabled = this.chkViet.Checked;
        }

        private void btnRTF_Click(object sender, EventArgs e)
        {
            // Shows the box's current RTF markup in a settings prompt; nothing from the prompt is
            // written back to the box.
            DialogService.GetSettings().PromptInput(Localizer.Decrypt(""), this.txtLanguageText.Rtf);
        }



        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel = new System.Windows.Forms.Panel();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.pnlFont = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.cmbFontSize = new System.Windows.Forms.ComboBox();
            this.btnColor = new System.Windows.Forms.Button();
            this.btnUnderline = new System.Windows.Forms.Button();
            this.btnItalic = new System.Windows.Forms.Button();
            this.btnBold = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.txtLanguageText = new System.Windows.Forms.RichTextBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnRTF = new System.Windows.Forms.Button();
            this.chkMultiline = new System.Windows.Forms.CheckBox();
            this.chkViet = new System.Windows.Forms.CheckBox();
            this.panel.SuspendLayout();
            this.tableLayoutPanel.SuspendLayout();
            this.pnlFont.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel
            // 
            this.panel.Controls.Add(this.btnSubmit);
            this.panel.Controls.Add(this.btnClose);
            this.panel.Location = new System.Drawing.Point(123, 179);
            this.panel.Name = "panel";
            this.panel.Size = new System.Drawing.Size(386, 40);
            this.panel.TabIndex = 4;
            // 
            // btnSubmit
            // 
            this.btnSubmit.Location = new System.Drawing.Point(3, 0);
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.Size = new System.Drawing.Size(107, 27);
            this.btnSubmit.TabIndex = 0;
            this.btnSubmit.Text = "";
            this.btnSubmit.UseVisualStyleBackColor = true;
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(269, 2);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(114, 27);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // tableLayoutPanel
            // 
            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 23.39181F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 76.60818F));
            this.tableLayoutPanel.Controls.Add(this.panel, 1, 2);
            this.tableLayoutPanel.Controls.Add(this.pnlFont, 1, 0);
            this.tableLayoutPanel.Controls.Add(this.panel1, 1, 1);
            this.tableLayoutPanel.Controls.Add(this.panel2, 0, 1);
            this.tableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.RowCount = 4;
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 143F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 107F));
            this.tableLayoutPanel.Size = new System.Drawing.Size(513, 232);
            this.tableLayoutPanel.TabIndex = 0;
            // 
            // pnlFont
            // 
            this.pnlFont.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.pnlFont.Controls.Add(this.label1);
            this.pnlFont.Controls.Add(this.cmbFontSize);
            this.pnlFont.Controls.Add(this.btnColor);
            this.pnlFont.Controls.Add(this.btnUnderline);
            this.pnlFont.Controls.Add(this.btnItalic);
            this.pnlFont.Controls.Add(this.btnBold);
            this.pnlFont.Location = new System.Drawing.Point(123, 4);
            this.pnlFont.Name = "pnlFont";
            this.pnlFont.Size = new System.Drawing.Size(383, 25);
            this.pnlFont.TabIndex = 16;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(137, 4);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(38, 16);
            this.label1.TabIndex = 6;
            this.label1.Text = "";
            // 
            // cmbFontSize
            // 
            this.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbFontSize.FormattingEnabled = true;
            this.cmbFontSize.Items.AddRange(new object[] {
            "",
            "",
            ""});
            this.cmbFontSize.Location = new System.Drawing.Point(176, 1);
            this.cmbFontSize.Name = "cmbFontSize";
            this.cmbFontSize.Size = new System.Drawing.Size(81, 24);
            this.cmbFontSize.TabIndex = 5;
            this.cmbFontSize.SelectedIndexChanged += new System.EventHandler(this.cmbFontSize_SelectedIndexChanged);
            // 
            // btnColor
            // 
            this.btnColor.BackColor = System.Drawing.SystemColors.Control;
            this.btnColor.Location = new System.Drawing.Point(84, 2);
            this.btnColor.Name = "btnColor";
            this.btnColor.Size = new System.Drawing.Size(42, 21);
            this.btnColor.TabIndex = 4;
            this.btnColor.UseVisualStyleBackColor = false;
            this.btnColor.Click += new System.EventHandler(this.btnColor_Click);
            // 
            // btnUnderline
            // 
            this.btnUnderline.Image = global::Renvevik.WinForm.Properties.Resources.ImageThird;
            this.btnUnderline.Location = new System.Drawing.Point(56, 3);
            this.btnUnderline.Name = "btnUnderline";
            this.btnUnderline.Size = new System.Drawing.Size(22, 20);
            this.btnUnderline.TabIndex = 3;
            this.btnUnderline.UseVisualStyleBackColor = true;
            this.btnUnderline.Click += new System.EventHandler(this.btnUnderline_Click);
            // 
            // btnItalic
            // 
            this.btnItalic.Image = global::Renvevik.WinForm.Properties.Resources.ImageSecond;
            this.btnItalic.Location = new System.Drawing.Point(28, 3);
            this.btnItalic.Name = "btnItalic";
            this.btnItalic.Size = new System.Drawing.Size(22, 20);
            this.btnItalic.TabIndex = 2;
            this.btnItalic.UseVisualStyleBackColor = true;
            this.btnItalic.Click += new System.EventHandler(this.btnItalic_Click);
            // 
            // btnBold
            // 
            this.btnBold.Image = global::Renvevik.WinForm.Properties.Resources.ImageFirst;
            this.btnBold.Location = new System.Drawing.Point(0, 3);
            this.btnBold.Name = "btnBold";
            this.btnBold.Size = new System.Drawing.Size(22, 20);
            this.btnBold.TabIndex = 1;
            this.btnBold.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnBold.UseVisualStyleBackColor = true;
            this.btnBold.Click += new System.EventHandler(this.btnBold_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.txtLanguageText);
            this.panel1.Location = new System.Drawing.Point(123, 36);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(383, 137);
            this.panel1.TabIndex = 17;
            // 
            // txtLanguageText
            // 
            this.txtLanguageText.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.txtLanguageText.Location = new System.Drawing.Point(3, 3);
            this.txtLanguageText.Name = "txtLanguageText";
            this.txtLanguageText.Size = new System.Drawing.Size(383, 131);
            this.txtLanguageText.TabIndex = 5;
            this.txtLanguageText.Text = "";
            this.txtLanguageText.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmLanguageText_KeyDown);
            this.txtLanguageText.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtLanguageText_KeyPress);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnRTF);
            this.panel2.Controls.Add(this.chkMultiline);
            this.panel2.Controls.Add(this.chkViet);
            this.panel2.Location = new System.Drawing.Point(3, 36);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(114, 134);
            this.panel2.TabIndex = 18;
            // 
            // btnRTF
            // 
            this.btnRTF.Location = new System.Drawing.Point(18, 95);
            this.btnRTF.Name = "btnRTF";
            this.btnRTF.Size = new System.Drawing.Size(82, 27);
            this.btnRTF.TabIndex = 2;
            this.btnRTF.Text = "";
            this.btnRTF.UseVisualStyleBackColor = true;
            this.btnRTF.Click += new System.EventHandler(this.btnRTF_Click);
            // 
            // chkMultiline
            // 
            this.chkMultiline.AutoSize = true;
            this.chkMultiline.Location = new System.Drawing.Point(4, 42);
            this.chkMultiline.Name = "chkMultiline";
            this.chkMultiline.Size = new System.Drawing.Size(83, 20);
            this.chkMultiline.TabIndex = 1;
            this.chkMultiline.Text = "";
            this.chkMultiline.UseVisualStyleBackColor = true;
            // 
            // chkViet
            // 
            this.chkViet.AutoSize = true;
            this.chkViet.Location = new System.Drawing.Point(4, 16);
            this.chkViet.Name = "chkViet";
            this.chkViet.Size = new System.Drawing.Size(82, 20);
            this.chkViet.TabIndex = 0;
            this.chkViet.Text = "";
            this.chkViet.UseVisualStyleBackColor = true;
            this.chkViet.CheckedChanged += new System.EventHandler(this.chkViet_CheckedChanged);
            // 
            // frmLanguageText
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(513, 214);
            this.ControlBox = false;
            this.Controls.Add(this.tableLayoutPanel);
            this.Font = new Font("Tahoma", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = FormBorderStyle.Fixed3D;
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.MaximizeBox = false;
            this.Name = "frmLanguageText";
            this.ShowInTaskbar = false;
            this.Text = "";
            this.Load += new System.EventHandler(this.frmLanguageText_Load);
            this.panel.ResumeLayout(false);
            this.tableLayoutPanel.ResumeLayout(false);
            this.pnlFont.ResumeLayout(false);
            this.pnlFont.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
