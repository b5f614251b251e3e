using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace IxneLia.SharedCodeCS.UI
{
	/// <summary>
	/// Small topmost dialog shown while the application shuts down. Its Closing handler cancels
	/// every close attempt while IgnoreClosing is true, so the owner must set it false before
	/// closing the form. Message replaces the label text.
	/// </summary>
	public class FormAppExiting : System.Windows.Forms.Form
	{
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label lblMessage;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

		/// <summary>
		/// Starts true, so the form cannot be closed by the user or by code until this is cleared.
		/// </summary>
		bool _ignoreClosing = true;

		public FormAppExiting()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.Closing += new CancelEventHandler(FormAppExiting_Closing);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FormAppExiting));
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(16, 8);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(32, 32);
            this.pictureBox1.TabIndex = 0;
            this.pictureBox1.TabStop = false;
            // 
            // lblMessage
            // 
            this.lblMessage.Location = new System.Drawing.Point(64, 16);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(264, 32);
            this.lblMessage.TabIndex = 1;
            this.lblMessage.Text = "Closing Application...";
            // 
            // FormAppExiting
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(338, 72);
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.pictureBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAppExiting";
            this.Text = "Closing Application";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.FormAppExiting_Load);
            this.ResumeLayout(false);

        }
		#endregion

		public bool IgnoreClosing
		{
			set
			{
				_ignoreClosing = value;
			}
			get
			{
				return _ignoreClosing;
			}
		}

		public string Message
		{
			set
			{
				// Writes straight to the label; there is no getter.
				lblMessage.Text = value;
			}
		}

		private void FormAppExiting_Load(object sender, System.EventArgs e)
		{
			CenterToScreen();
		}

		private void FormAppExiting_Closing(object sender, CancelEventArgs e)
		{
			// Cancelling here blocks Close as well as the title-bar close button while
			// _ignoreClosing is true.
			e.Cancel = _ignoreClosing;
		}
	}
}
