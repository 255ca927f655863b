/*
 * First wizard page, where the user chooses between starting a new email merge and resuming one
 * from a previous sent log. Choosing resume shows the log picker controls, and the Select button
 * fills a read-only box from a modal log list. When the wizard leaves the page, AboutToHide loads
 * the chosen log and stores its name in a shared static field, or clears that field for a fresh
 * start. Returning false cancels the page change.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace MailMergePRO
{
	/// <summary>
	/// Summary description for MailMergeStep1.
	/// </summary>
	public class MailMergeStep1 : BaseWizardForm
	{
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.LinkLabel llblMore;
		private System.Windows.Forms.RadioButton rdbtnResume;
		private System.Windows.Forms.RadioButton rdbtnStart;
		private System.Windows.Forms.Button btnOpen;
		/// <summary>
		/// Read-only, so its text comes only from the log dialog; it is treated as a file name
		/// inside the SentLog folder.
		/// </summary>
		private System.Windows.Forms.TextBox txtLogFile;
		private System.Windows.Forms.Label lblLogFile;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public MailMergeStep1()
		{
			// Required for Windows Form Designer support
			InitializeComponent();
      
		}

	
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		/// 
		private void InitializeComponent()
		{
            this.label3 = new System.Windows.Forms.Label();
            this.llblMore = new System.Windows.Forms.LinkLabel();
            this.rdbtnResume = new System.Windows.Forms.RadioButton();
            this.rdbtnStart = new System.Windows.Forms.RadioButton();
            this.btnOpen = new System.Windows.Forms.Button();
            this.txtLogFile = new System.Windows.Forms.TextBox();
            this.lblLogFile = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // pictureBox2
            // 
            this.pictureBox2.Name = "pictureBox2";
            // 
            // picBackGround
            // 
            this.picBackGround.Name = "picBackGround";
            this.picBackGround.Size = new System.Drawing.Size(716, 70);
            // 
            // lblTitle
            // 
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.Text = "Welcome to CYVETO Email Merge Wizard";
            // 
            // picLogo
            // 
            this.picLogo.Location = new System.Drawing.Point(614, 8);
            this.picLogo.Name = "picLogo";
            // 
            // lblDesc
            // 
            this.lblDesc.Name = "lblDesc";
            this.lblDesc.Text = "This wizard will help you send  bulk emails.";
            // 
            // label3
            // 
            this.label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.label3.Location = new System.Drawing.Point(176, 152);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(408, 48);
            this.label3.TabIndex = 50;
            this.label3.Text = "CYVETO Email Merge PRO! is a fast, powerful yet simple to use bulk email processing a" +
                "pplication designed primarily for a newsletter publisher’s subscriber list. Email" +
                " Merge PRO! makes email distribution easy! ";
            // 
            // llblMore
            // 
            this.llblMore.Location = new System.Drawing.Point(450, 178);
            this.llblMore.Name = "llblMore";
            this.llblMore.Size = new System.Drawing.Size(56, 16);
            this.llblMore.TabIndex = 51;
            this.llblMore.TabStop = true;
            this.llblMore.Text = "More";
            this.llblMore.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llblMore_LinkClicked);
            // 
            // rdbtnResume
            // 
            this.rdbtnResume.Location = new System.Drawing.Point(184, 264);
            this.rdbtnResume.Name = "rdbtnResume";
            this.rdbtnResume.Size = new System.Drawing.Size(376, 24);
            this.rdbtnResume.TabIndex = 52;
            this.rdbtnResume.Text = "I want to resume from previous email merge";
            // 
            // rdbtnStart
            // 
            this.rdbtnStart.Checked = true;
            this.rdbtnStart.Location = new System.Drawing.Point(184, 216);
            this.rdbtnStart.Name = "rdbtnStart";
            this.rdbtnStart.Size = new System.Drawing.Size(368, 24);
            this.rdbtnStart.TabIndex = 53;
            this.rdbtnStart.TabStop = true;
            this.rdbtnStart.Text = "I want to start from the beginning";
            this.rdbtnStart.CheckedChanged += new System.EventHandler(this.rdbtnStart_CheckedChanged);
            // 
            // btnOpen
            // 
            this.btnOpen.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnOpen.Location = new System.Drawing.Point(576, 312);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(56, 22);
            this.btnOpen.TabIndex = 57;
            this.btnOpen.Text = "Select";
            this.btnOpen.Visible = false;
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // txtLogFile
            // 
            this.txtLogFile.Location = new System.Drawing.Point(200, 312);
            this.txtLogFile.Name = "txtLogFile";
            this.txtLogFile.ReadOnly = true;
            this.txtLogFile.Size = new System.Drawing.Size(376, 20);
            this.txtLogFile.TabIndex = 56;
            this.txtLogFile.Text = "";
            this.txtLogFile.Visible = false;
            // 
            // lblLogFile
            // 
            this.lblLogFile.Location = new System.Drawing.Point(200, 296);
            this.lblLogFile.Name = "lblLogFile";
            this.lblLogFile.Size = new System.Drawing.Size(136, 16);
            this.lblLogFile.TabIndex = 58;
            this.lblLogFile.Text = "Previous Log File Name:";
            this.lblLogFile.Visible = false;
            // 
            // MailMergeStep1
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(686, 451);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.lblLogFile,
                                                                          this.btnOpen,
                                                                          this.txtLogFile,
                                                                          this.rdbtnStart,
                                                                          this.rdbtnResume,
                                                                          this.llblMore,
                                                                          this.label3});
            this.Name = "MailMergeStep1";
            this.Controls.SetChildIndex(this.pictureBox2, 0);
            this.Controls.SetChildIndex(this.picBackGround, 0);
            this.Controls.SetChildIndex(this.picLogo, 0);
            this.Controls.SetChildIndex(this.lblTitle, 0);
            this.Controls.SetChildIndex(this.lblDesc, 0);
            this.Controls.SetChildIndex(this.label3, 0);
            this.Controls.SetChildIndex(this.llblMore, 0);
            this.Controls.SetChildIndex(this.rdbtnResume, 0);
            this.Controls.SetChildIndex(this.rdbtnStart, 0);
            this.Controls.SetChildIndex(this.txtLogFile, 0);
            this.Controls.SetChildIndex(this.btnOpen, 0);
            this.Controls.SetChildIndex(this.lblLogFile, 0);
            this.ResumeLayout(false);

        }
		#endregion

		/// <summary>
		/// Opens the product page in a browser; any launch failure is shown as a warning instead of
		/// being thrown.
		/// </summary>
		private void llblMore_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			try
			{
				System.Diagnostics.Process.Start("IExplore","http://www.mailmergeproduct.example/EmailMergePRO/");
			}
			catch(Exception err)
			{
                System.Windows.Forms.MessageBox.Show("Error -" + err.Message, "CYVETO Email Merge PRO!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation );
			}
		}

		private void btnOpen_Click(object sender, System.EventArgs e)
		{
			try
			{
				PreviousLogs frmPrevLog = new PreviousLogs();
				frmPrevLog.ShowInTaskbar = false;
				// Modal, so SelectedLog is read only after the user closes the dialog.
				frmPrevLog.ShowDialog();
				txtLogFile.Text = frmPrevLog.SelectedLog;
				frmPrevLog.Dispose();
				// The warning appears only when a log was actually chosen; an empty selection
				// leaves the box blank.
				if(txtLogFile.Text.Trim().Length > 0)
				{
					MessageBox.Show("It is not recommended you use old log files to resume if you have made changes on the database.", "CYVETO Email Merge PRO - Resume", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
			catch(Exception err)
			{
				MessageBox.Show(err.Message);
			}
		}
		#region Disable/enable controls
		private void SetVisibleControl()
		{
			if(rdbtnResume.Checked)
			{
				lblLogFile.Visible = true;
				txtLogFile.Visible = true;
				btnOpen.Visible = true;
			}
			else
			{
				lblLogFile.Visible = false;
				txtLogFile.Visible = false;
				btnOpen.Visible = false;
			}
		}
		#endregion

		#region Radio button events
		/// <summary>
		/// Only Start's event is wired, but checking Resume unchecks Start in the same container,
		/// so this handler also covers switching to Resume.
		/// </summary>
		private void rdbtnStart_CheckedChanged(object sender, System.EventArgs e)
		{
			if(rdbtnResume.Checked && System.IO.Directory.Exists(Application.StartupPath + "\\SentLog")==false)
			{
				MessageBox.Show("There is no log file to select. Please start from the beginning!",
					Application.ProductName,		MessageBoxButtons.OK,
					MessageBoxIcon.Error);
				// Re-checking Start raises this handler again with Resume unchecked, which hides
				// the log controls; returning here avoids a second SetVisibleControl call.
				rdbtnStart.Checked = true;
				return;
			}
			SetVisibleControl();
		}
		#endregion
		#region base form custom events
		public override bool AboutToHide(bool GoingNext)
		{
			//This function is called when the form is about to change to another form

			//To let the parent form cancel this event, return false
            		
			if(rdbtnResume.Checked && txtLogFile.Text.Trim().Length > 0)
			{
				// If the log fails to load, strResumeLog keeps its earlier value.
				if(clsSentEmailManager.LoadOldLogIntoHash(Application.StartupPath + "\\SentLog\\" + txtLogFile.Text))
				{
					clsMailMergeFunctions.strResumeLog = txtLogFile.Text;
				}
				else
				{
					MessageBox.Show(txtLogFile.Text + " is not a valid log file. Please select again.", "CYVETO Email Merge PRO - Resume", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					txtLogFile.Focus();
					return false;
				}
			}
			else if(rdbtnResume.Checked)
			{
				MessageBox.Show("Please select a log file using the select button.", "CYVETO Email Merge PRO - Resume", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return false;
			}
			else
			{
				// An empty resume name marks a fresh start for later steps.
				clsMailMergeFunctions.strResumeLog = "";
			}
			return true;
		}
		#endregion
	}
}
