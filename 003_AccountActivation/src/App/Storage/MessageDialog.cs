/*
 * Shows a caption, an RTF or plain-text message and a row of buttons built from the caller's
 * captions. Clicking any button stores that button's text as the result and closes the form, so
 * the caller reads GetResult after the dialog has closed. A null button list gives a single "OK"
 * button.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace App.Storage {
	class MessageDialog : Form {
		string result;
		Panel panelButton;
		RichTextBox rtbMessage;
		System.ComponentModel.IContainer components = null;

		public MessageDialog(string caption, string message, string[] buttons) {
			Init(caption, message, buttons);
		}

		void Init(string caption, string message, string[] buttons) {
			InitializeComponent();
			Text = caption;
			TopMost = true;
			// Setting Rtf throws on text that is not valid RTF, so the message is then shown as
			// plain text.
			try {
				rtbMessage.Rtf = message;
			} catch { rtbMessage.Text = message; }; 
			if(buttons == null) {
				buttons = new List<string>() { "OK" }.ToArray();
			}
			AddButtonOnPanel(buttons);
		}

		private void MessageDialog_Load(object sender, EventArgs e) {
			TopMost = true;
			// A position of 0,0 counts as not placed by the caller, so only then is the dialog
			// centered.
			if(this.Top == 0 && this.Left == 0) {
				CenterToScreen();
			}
		}

		void AddButtonOnPanel(string[] buttons) {
			// Buttons are laid out from the right edge leftward, so reversing keeps the caller's
			// order from left to right. This reverses the caller's own array.
			Array.Reverse(buttons);
			panelButton.Controls.Clear();
			int right = panelButton.Right;
			Button button;
			foreach(var buttonCaption in buttons) {
				// Empty captions get no button and leave no gap.
				if(buttonCaption.Length > 0) {
					button = new Button();
					button.Width = 30;
					button.Padding = new Padding(3);
					button.Text = buttonCaption;
					button.AutoSize = true;
					button.AutoSizeMode = AutoSizeMode.GrowAndShrink;
					button.Height = panelButton.Height - button.Padding.Vertical;
					button.Anchor = AnchorStyles.Right;
					button.Click += new EventHandler(OnButtonClick);
					// Each button moves the running edge left by its width plus a 10-pixel gap.
					right -= button.Width + 10;
					button.Left = right;
					button.Top = 8;
					panelButton.Controls.Add(button);
				}
			}
		} 

		void OnButtonClick(object sender, EventArgs e) {
			var btn = sender as Button;
			// Stays null if the form closes without a button click.
			result = btn.Text;
			Close();
		}

		public string GetResult() {
			return result;
		}

		protected override void Dispose(bool disposing) {
			if(disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		void InitializeComponent() {
			panelButton = new Panel();
			rtbMessage = new RichTextBox();
			this.SuspendLayout();
			panelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			panelButton.Location = new Point(8, 140);
			panelButton.Name = "panelButton";
			panelButton.Size = new Size(381, 39);
			panelButton.TabIndex = 0;
			rtbMessage.BackColor = SystemColors.Control;
			rtbMessage.BorderStyle = BorderStyle.None;
			rtbMessage.Location = new Point(8, 12);
			rtbMessage.Name = "rtbMessage";
			rtbMessage.Size = new Size(377, 122);
			rtbMessage.TabIndex = 1;
			rtbMessage.Text = "";
			this.AutoScaleDimensions = new SizeF(7f, 16f);
			this.AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new Size(397, 184);
			ControlBox = false;
			this.Controls.Add(rtbMessage);
			this.Controls.Add(panelButton);
			this.Font = new Font("Tahoma", 9.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			FormBorderStyle = FormBorderStyle.FixedSingle;
			Margin = new Padding(3, 4, 3, 4);
			this.Name = "MessageDialog";
			this.Text = "";
			Load += new EventHandler(MessageDialog_Load);
			this.ResumeLayout(false);
		}
	}
}
