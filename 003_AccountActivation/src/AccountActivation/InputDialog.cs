/*
 * Asks the user for one line of text, showing message above a box prefilled with defaultInput and
 * the user's full name as the title. OK and Enter close the dialog with the typed text; Cancel
 * puts the default back first, so GetAnswer then returns it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using App.Storage;
using Renvevik.Common;

namespace AccountActivation
{
    public class InputDialog : Form
    {
        string defaultAnswer;
        private IContainer components;
        private Label lblMessage;
        private TextBox txtAnswer;
        private Button btnOK;
        private Button btnCancel;

        public InputDialog(string message, string defaultInput)
        {
            this.components = null;
            this.InitializeComponent();
            Util.SetDialogStyle(this);
            this.txtAnswer.Text = defaultInput;
            // Kept apart from the text box, whose text changes as the user types, so Cancel can
            // restore it.
            defaultAnswer = defaultInput;
            this.lblMessage.Text = message;
            this.Text = DialogService.GetUserFullName();
        }

        private void InputDialog_Load(object sender, System.EventArgs e)
        {
        }

        private void InputDialog_Shown(object sender, EventArgs e)
        {
            this.txtAnswer.Focus();
        }

        public string GetAnswer()
        {
            return this.txtAnswer.Text;
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void txtAnswer_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar != '\r')
                return;
            // Marks the Enter key handled so the text box does not process it further, then acts
            // as OK.
            e.Handled = true;
            this.btnOK_Click(null, null);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.txtAnswer.Text = this.defaultAnswer;
            this.btnOK_Click(null, null);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lblMessage = new Label();
            this.txtAnswer = new TextBox();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // lblMessage
            // 
            this.lblMessage.AutoSize = true;
            this.lblMessage.Location = new Point(12, 9);
            this.lblMessage.Name = "";
            this.lblMessage.Size = new Size(160, 16);
            this.lblMessage.TabIndex = 0;
            this.lblMessage.Text = "";
            // 
            // txtAnswer
            // 
            this.txtAnswer.BorderStyle = BorderStyle.FixedSingle;
            this.txtAnswer.Location = new Point(14, 37);
            this.txtAnswer.Name = "";
            this.txtAnswer.Size = new Size(416, 22);
            this.txtAnswer.TabIndex = 2;
            this.txtAnswer.KeyPress += new KeyPressEventHandler(this.txtAnswer_KeyPress);
            // 
            // btnOK
            // 
            this.btnOK.Location = new Point(353, 71);
            this.btnOK.Name = "";
            this.btnOK.Size = new Size(75, 27);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new Point(231, 71);
            this.btnCancel.Name = "";
            this.btnCancel.Size = new Size(94, 27);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // InputDialog
            // 
            this.AutoScaleDimensions = new SizeF(7f, 16f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(440, 104);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtAnswer);
            this.Controls.Add(this.lblMessage);
            this.Font = new Font("", 9.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.Margin = new Padding(3, 4, 3, 4);
            this.Name = "";
            this.Text = "";
            this.Load += new EventHandler(this.InputDialog_Load);
            this.Shown += new EventHandler(this.InputDialog_Shown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
