using System;
using System.IO;
using System.Windows.Forms;

namespace MailMergePRO
{
	/// <summary>
	/// Wizard step that picks the newsletter body: a file or an http address, kept in the setting
	/// "Newsletter".
	/// </summary>
	public class MailMergeStep2 : BaseWizardForm
	{
		private System.Windows.Forms.Label lblNewsletter;
		private System.Windows.Forms.TextBox txtNewsletter;
		private System.Windows.Forms.Button btnBrowse;
		private System.Windows.Forms.Label lblHint;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public MailMergeStep2()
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
		private void InitializeComponent()
		{
			this.lblNewsletter = new System.Windows.Forms.Label();
			this.txtNewsletter = new System.Windows.Forms.TextBox();
			this.btnBrowse = new System.Windows.Forms.Button();
			this.lblHint = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// picBackGround
			// 
			this.picBackGround.Size = new System.Drawing.Size(716, 70);
			// 
			// lblTitle
			// 
			this.lblTitle.Text = "Newsletter";
			// 
			// lblDesc
			// 
			this.lblDesc.Text = "Select the newsletter to send: a file or a web page.";
			// 
			// lblNewsletter
			// 
			this.lblNewsletter.Location = new System.Drawing.Point(192, 136);
			this.lblNewsletter.Name = "lblNewsletter";
			this.lblNewsletter.Size = new System.Drawing.Size(352, 16);
			this.lblNewsletter.TabIndex = 80;
			this.lblNewsletter.Text = "Newsletter file or web address:";
			// 
			// txtNewsletter
			// 
			this.txtNewsletter.Location = new System.Drawing.Point(192, 152);
			this.txtNewsletter.Name = "txtNewsletter";
			this.txtNewsletter.Size = new System.Drawing.Size(352, 20);
			this.txtNewsletter.TabIndex = 0;
			this.txtNewsletter.Text = "";
			// 
			// btnBrowse
			// 
			this.btnBrowse.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnBrowse.Location = new System.Drawing.Point(544, 152);
			this.btnBrowse.Name = "btnBrowse";
			this.btnBrowse.Size = new System.Drawing.Size(70, 22);
			this.btnBrowse.TabIndex = 1;
			this.btnBrowse.Text = "Browse";
			this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
			// 
			// lblHint
			// 
			this.lblHint.Location = new System.Drawing.Point(192, 184);
			this.lblHint.Name = "lblHint";
			this.lblHint.Size = new System.Drawing.Size(422, 32);
			this.lblHint.TabIndex = 81;
			this.lblHint.Text = "e.g. C:\\Newsletters\\June.htm or http://www.ourserver.com/June.htm";
			// 
			// MailMergeStep2
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(686, 451);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.lblHint,
																		  this.btnBrowse,
																		  this.txtNewsletter,
																		  this.lblNewsletter});
			this.Name = "MailMergeStep2";
			this.ResumeLayout(false);

		}
		#endregion

		private void btnBrowse_Click(object sender, System.EventArgs e)
		{
			OpenFileDialog openFileDialog1 = new OpenFileDialog();
			openFileDialog1.Filter = "HTML files (*.htm;*.html)|*.htm;*.html|Text files (*.txt)|*.txt|All files (*.*)|*.*";
			openFileDialog1.RestoreDirectory = true;
			if (openFileDialog1.ShowDialog() == DialogResult.OK)
			{
				txtNewsletter.Text = openFileDialog1.FileName;
			}
		}

		#region base form custom events
		/// <summary>
		/// Shows the newsletter saved last time.
		/// </summary>
		public override bool AboutToShow(bool GoingNext)
		{
			try
			{
				txtNewsletter.Text = clsSettings.GetHashValue("Newsletter");
			}
			catch (Exception ex)
			{
				MessageBox.Show("Error locating XML files in the same folder as the application. \n  Error details: " + ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			return true;
		}

		/// <summary>
		/// Going on needs a newsletter: an http address, or a file that exists. It is saved as the
		/// setting "Newsletter"; a file's size is kept for the summary step.
		/// </summary>
		public override bool AboutToHide(bool GoingNext)
		{
			if (!GoingNext)
			{
				return true;
			}

			string strNewsletter = txtNewsletter.Text.Trim();
			bool isUrl = strNewsletter.ToLower().IndexOf("http://") > -1;
			if (strNewsletter == "")
			{
				MessageBox.Show("Please select a newsletter file or enter its web address!", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				txtNewsletter.Focus();
				return false;
			}
			if (!isUrl && !File.Exists(strNewsletter))
			{
				MessageBox.Show("The newsletter file (" + strNewsletter + ") does not exist.", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				txtNewsletter.Focus();
				txtNewsletter.SelectAll();
				return false;
			}

			string err = clsSettings.UpdateSettingsIntoXML("Newsletter", strNewsletter, Application.StartupPath + clsMailMergeFunctions.SETTINGSXMLFILEPATH);
			if (err != "")
			{
				MessageBox.Show(err, "Error on saving xml", MessageBoxButtons.OK, MessageBoxIcon.Stop);
				return false;
			}
			clsMailMergeFunctions.slongFileSize = isUrl ? "0" : new FileInfo(strNewsletter).Length.ToString();
			return true;
		}
		#endregion
	}
}
