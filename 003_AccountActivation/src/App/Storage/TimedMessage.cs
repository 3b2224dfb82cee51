/*
 * Shows a borderless, topmost message strip that closes itself after a given number of
 * milliseconds, counted from the Load event. A 10 ms timer checks the elapsed time. A value of
 * zero or less never starts the timer, so the form then stays open until something else closes it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace App.Storage {
	class TimedMessage : Form {
		int startTick;
		int closeCondition;
		Label lblStatus;
		Timer timer;
		System.ComponentModel.IContainer components = null;

		public TimedMessage(int numMilliSecondsToClose, string message) {
			InitializeComponent();
			closeCondition = numMilliSecondsToClose;
			lblStatus.Text = message;
			ShowInTaskbar = false;
		}

		private void HandleTimerTick(object sender, EventArgs e) {
			// With unchecked int arithmetic, the subtraction still gives the elapsed time after
			// TickCount wraps to negative.
			if(Environment.TickCount - startTick >= closeCondition) {
				this.Close();
			}
		}

		private void lblStatus_Click(object sender, EventArgs e) {
		}

		public void SetMessage(string message) {
			lblStatus.Text = message;
		}

		private void TimedMessage_Load(object sender, EventArgs e) {
			// Starting the clock in Load, not in the constructor, excludes the time between
			// creating the form and showing it.
			if(closeCondition > 0) {
				startTick = Environment.TickCount;
				timer.Interval = 10;
				timer.Enabled = true;
			}
			TopMost = true;
			this.Visible = true;
		}

		private void TimedMessage_Shown(object sender, EventArgs e) {
			ShowInTaskbar = false;
			TopMost = true;
			this.BringToFront();
		}

		protected override void Dispose(bool disposing) {
			if(disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		void InitializeComponent() {
			components = new System.ComponentModel.Container();
			lblStatus = new Label();
			timer = new Timer(components);
			this.SuspendLayout();
			lblStatus.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			lblStatus.BackColor = SystemColors.Info;
			lblStatus.Font = new Font("Tahoma", 9.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblStatus.Location = new Point(1, 1);
			lblStatus.Name = "lblStatus";
			lblStatus.Size = new Size(357, 64);
			lblStatus.TabIndex = 0;
			lblStatus.Text = "";
			lblStatus.TextAlign = ContentAlignment.MiddleCenter;
			lblStatus.Click += new EventHandler(lblStatus_Click);
			timer.Interval = 10;
			timer.Tick += new EventHandler(HandleTimerTick);
			this.AutoScaleDimensions = new SizeF(7f, 16f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = SystemColors.ControlDark;
			ClientSize = new Size(359, 67);
			this.Controls.Add(lblStatus);
			this.Font = new Font("Tahoma", 9.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			FormBorderStyle = FormBorderStyle.None;
			Margin = new Padding(3, 4, 3, 4);
			this.Name = "TimedMessage";
			this.Text = "";
			Load += new EventHandler(TimedMessage_Load);
			Shown += new EventHandler(TimedMessage_Shown);
			this.ResumeLayout(false);
		}
	}
}
