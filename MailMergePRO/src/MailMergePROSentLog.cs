/*
 * A window that shows a data grid under a title banner, with one shared instance created on first
 * use through GetMailMergeSentLog. Pressing OK only hides the window, so the same instance, and
 * whatever the grid holds, can be shown again later.
 */
using System;
using System.Windows.Forms;

namespace MailMergePRO
{
	public class MailMergePROSentLog : System.Windows.Forms.Form
	{ 
		#region var declare
		private static MailMergePROSentLog this_form;
		#endregion

		#region contructor and destructor
		public MailMergePROSentLog()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		#endregion

		#region IDisposable Pattern
		//this class is used for SingleInstance object
		public static MailMergePROSentLog GetMailMergeSentLog
		{
			get 
			{ 
				// The instance is created on the first read and the same one is returned on every
				// later read.
				if(this_form==null) this_form = new MailMergePROSentLog(); 
				return this_form;
			}
		}

		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				if( components != null ) 	components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region UI element and method
        private System.Windows.Forms.DataGrid dgdErrorLog;
		protected System.Windows.Forms.PictureBox picBackGround;
		protected System.Windows.Forms.Label lblTitle;
		protected System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.DataGridTableStyle dataGridTableStyle1;
		private System.ComponentModel.Container components = null;

		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MailMergePROSentLog));
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblTitle = new System.Windows.Forms.Label();
			this.dgdErrorLog = new System.Windows.Forms.DataGrid();
			this.dataGridTableStyle1 = new System.Windows.Forms.DataGridTableStyle();
			this.btnOK = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.dgdErrorLog)).BeginInit();
			this.SuspendLayout();
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(-120, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(736, 48);
			this.picBackGround.TabIndex = 78;
			this.picBackGround.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(0, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(368, 24);
			this.lblTitle.TabIndex = 79;
			this.lblTitle.Text = " Log for last sent emails";
			// 
			// dgdErrorLog
			// 
			this.dgdErrorLog.DataMember = "";
			this.dgdErrorLog.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dgdErrorLog.Location = new System.Drawing.Point(0, 48);
			this.dgdErrorLog.Name = "dgdErrorLog";
			this.dgdErrorLog.PreferredColumnWidth = 120;
			this.dgdErrorLog.Size = new System.Drawing.Size(512, 312);
			this.dgdErrorLog.TabIndex = 80;
			this.dgdErrorLog.TableStyles.AddRange(new System.Windows.Forms.DataGridTableStyle[] {
																									this.dataGridTableStyle1});
			// 
			// dataGridTableStyle1
			// 
			this.dataGridTableStyle1.DataGrid = this.dgdErrorLog;
			this.dataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dataGridTableStyle1.MappingName = "";
			this.dataGridTableStyle1.PreferredColumnWidth = 200;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(416, 376);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 81;
			this.btnOK.Text = "&OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// MailMergePROSentLog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(512, 405);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.dgdErrorLog);
			this.Controls.Add(this.lblTitle);
			this.Controls.Add(this.picBackGround);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "MailMergePROSentLog";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "CYVETO Email Merge PRO! - Error Log";
			this.Load += new System.EventHandler(this.MailMergePROSentLog_Load);
			((System.ComponentModel.ISupportInitialize)(this.dgdErrorLog)).EndInit();
			this.ResumeLayout(false);

		}
        #endregion

		#region Form event handling
		private void MailMergePROSentLog_Load(object sender, System.EventArgs e)
		{
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// Hiding rather than closing keeps the shared instance that GetMailMergeSentLog
			// returns usable for the next showing.
			this.Hide();
		}
		#endregion

    }
}
