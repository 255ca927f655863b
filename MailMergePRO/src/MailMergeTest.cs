using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Web.Mail;
using System.Net;

namespace MailMergePRO 
{
	/// <summary>
	/// Summary description for MailMergeTest.
	/// </summary>
	public partial class MailMergeTest : System.Windows.Forms.Form
	{
        protected System.Windows.Forms.PictureBox picBackGround;
        protected System.Windows.Forms.Label lblDescription;
        protected System.Windows.Forms.Label lblTitle;
		private System.Windows.Forms.Label label26;
		private System.Windows.Forms.TextBox txtEmailAddress;
        protected System.Windows.Forms.Button btnSend;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
		private System.Windows.Forms.PictureBox pictureBox1;
        protected System.Windows.Forms.Button btnCancel;

		//the Mailmerge singleton
		private static MailMergeTest this_form;
		//get the static copy of this form class
		//if no instance, create a new one
		//if already have an instance, retun to caller
		public static MailMergeTest GetMailMergeTest
		{
			// Creates the shared instance on first access. Once that form is closed and disposed,
			// this field still holds it.
			get
			{
				if(this_form == null)
				{
					this_form = new MailMergeTest();
				}
				return this_form;
			}
		}
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

		public MailMergeTest()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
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
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblDescription = new System.Windows.Forms.Label();
			this.lblTitle = new System.Windows.Forms.Label();
			this.label26 = new System.Windows.Forms.Label();
			this.txtEmailAddress = new System.Windows.Forms.TextBox();
			this.btnSend = new System.Windows.Forms.Button();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(0, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(424, 56);
			this.picBackGround.TabIndex = 77;
			this.picBackGround.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(8, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(368, 24);
			this.lblTitle.TabIndex = 78;
			this.lblTitle.Text = "Send Test Email";
			// 
			// lblDescription
			// 
			this.lblDescription.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblDescription.Location = new System.Drawing.Point(24, 34);
			this.lblDescription.Name = "lblDescription";
			this.lblDescription.Size = new System.Drawing.Size(368, 16);
			this.lblDescription.TabIndex = 79;
			this.lblDescription.Text = "Send the newsletter to one address before the bulk send.";
			// 
			// pictureBox1
			// 
			this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.pictureBox1.Location = new System.Drawing.Point(0, 56);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(424, 2);
			this.pictureBox1.TabIndex = 80;
			this.pictureBox1.TabStop = false;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(24, 72);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(376, 16);
			this.label1.TabIndex = 81;
			this.label1.Text = "The sender, subject, format, attachments and newsletter";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(24, 88);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(376, 16);
			this.label2.TabIndex = 82;
			this.label2.Text = "are those saved in the wizard.";
			// 
			// label26
			// 
			this.label26.Location = new System.Drawing.Point(24, 120);
			this.label26.Name = "label26";
			this.label26.Size = new System.Drawing.Size(88, 16);
			this.label26.TabIndex = 83;
			this.label26.Text = "Send test to:";
			// 
			// txtEmailAddress
			// 
			this.txtEmailAddress.Location = new System.Drawing.Point(112, 118);
			this.txtEmailAddress.Name = "txtEmailAddress";
			this.txtEmailAddress.Size = new System.Drawing.Size(288, 20);
			this.txtEmailAddress.TabIndex = 0;
			this.txtEmailAddress.Text = "";
			// 
			// btnSend
			// 
			this.btnSend.Location = new System.Drawing.Point(240, 160);
			this.btnSend.Name = "btnSend";
			this.btnSend.TabIndex = 1;
			this.btnSend.Text = "&Send";
			this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(325, 160);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.TabIndex = 2;
			this.btnCancel.Text = "&Close";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// MailMergeTest
			// 
			this.AcceptButton = this.btnSend;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(416, 197);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.btnCancel,
																		  this.btnSend,
																		  this.txtEmailAddress,
																		  this.label26,
																		  this.label2,
																		  this.label1,
																		  this.pictureBox1,
																		  this.lblDescription,
																		  this.lblTitle,
																		  this.picBackGround});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MailMergeTest";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = clsMailMergeFunctions.strProductName + " - Test Email";
			this.ResumeLayout(false);

		}
		#endregion

		private void btnSend_Click(object sender, System.EventArgs e)
		{
			if(!validateEmail())
				return;

			// The sender, subject, format, attachments and body all come from the stored settings.
			// Only the recipient comes from this form. A body that cannot be read, or an
			// EmailHTMLFormat that is not "True" or "False" in some casing, is reported as a send
			// failure.
			try
			{
				if(Send_Email(GetBody(),clsSettings.GetHashValue("EmailFrom"),clsSettings.GetHashValue("EmailSubject"),
					Convert.ToBoolean(clsSettings.GetHashValue("EmailHTMLFormat")),clsSettings.GetHashValue("EmailAttach")))
				{
					MessageBox.Show("The email has been successfully sent to " + txtEmailAddress.Text,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Information);
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show("The email has not been sent.  Error message: " + ex.Message,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Information);
			}
		}

		private bool validateEmail()
		{
			bool validFormat = false;

			// Checks only that there is at least one non-@ character followed by "@" and at least
			// one further character. Match is not anchored, so text around an address also passes.
			System.Text.RegularExpressions.Regex ar = new System.Text.RegularExpressions.Regex(@"(?<user>[^@]+)@(?<host>.+)");
			string email = this.txtEmailAddress.Text.ToString();
			
			System.Text.RegularExpressions.Match m = ar.Match(email);
			if (m.Success)
			{
				validFormat = true; 
			}
			else
			{
				MessageBox.Show(email + " is not a valid email address","CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Warning);
			}
			return validFormat;
		}

		/// <summary>
		/// will be called when kick off a mailmerge
		/// get the boby of the newsletter from an URL or a file
		/// </summary>
		/// <returns>string content </returns>
		private string GetBody()
		{
			string myBody = clsSettings.GetHashValue("Newsletter");
			StreamReader objReader;
			//if the file path start from "http"
			if(myBody.ToLower().IndexOf("http://") > -1)
			{
				//instance a httpwebrequest according to the url
				HttpWebRequest httpWebRequest1 = (HttpWebRequest) WebRequest.Create(myBody);
				HttpWebResponse httpWebResponse1 = (HttpWebResponse) httpWebRequest1.GetResponse();
				// The page is read as UTF-8, as File.OpenText reads a file below.
				objReader = new StreamReader(httpWebResponse1.GetResponseStream(), System.Text.Encoding.UTF8);
			}
			else
			{
				//get the body from the file path
				objReader = System.IO.File.OpenText(myBody);
			}

			//String content of the newsletter
			string sBody = string.Empty;			
			// Exceptions from reading or fetching the body reach btnSend_Click; the reader, and the
			// response under it, are closed either way.
			try
			{
				sBody = objReader.ReadToEnd();
			}
			finally
			{
				objReader.Close();
			}
			return sBody;
		}

		private bool Send_Email(string EmailMessage,string strEmailFrom,string strMessageSubject,bool bolHTMLFormat,string txtAttachFilePath)
		{
			try
			{
				//message type, will load the newsletter to this variable to send
				MailMessage Mmessage = new MailMessage();
				//from string 
				Mmessage.From =  strEmailFrom;
				//to string
				Mmessage.To = this.txtEmailAddress.Text;
				//subject string
				Mmessage.Subject = strMessageSubject;
				//email body text
				Mmessage.Body = EmailMessage;

				//store the reply to info from hash
				string strReplyTo = string.Empty;
				// An empty RepliesTo adds no reply-to header.
				strReplyTo = clsSettings.GetHashValue("RepliesTo");
				//if the reply address is not empty, add it to the head
				if(strReplyTo != "")
				{
					Mmessage.Headers.Add ("reply-to", strReplyTo);
				}

				//if the checkbox for HTML mail format is checked, set the message body format to HTML, otherwise TEXT format
				if(bolHTMLFormat)
				{
					Mmessage.BodyFormat = MailFormat.Html;
				}
				else
				{
					Mmessage.BodyFormat = MailFormat.Text;
				}

				//if the attachment path is not empty
				if(txtAttachFilePath != "") 
				{
					//if there is only 1 attachment path, attach it without  spliting
					if(txtAttachFilePath.IndexOf(";") ==-1)
					{
						Mmessage.Attachments.Add ( new MailAttachment(txtAttachFilePath));
					}
					//spliting the attachment paths seperated by ";" and attach files
					else
					{
						char[] splitter = {';'};
						string[] sAttachments ;
						sAttachments = txtAttachFilePath.Split(splitter);
						for(int i=0;i<sAttachments.Length;++i)
						{                
							// An empty entry, as after a trailing ";", attaches nothing.
							if(sAttachments[i].Trim() != "")
								Mmessage.Attachments.Add ( new MailAttachment(sAttachments[i].Trim()));
						}
					}

				}
				//set the SMTP server
				SmtpMail.SmtpServer = clsSettings.GetHashValue("MailServer");

				//send the email message
				SmtpMail.Send(Mmessage);
				return true ;
			}
			catch (Exception ex)
			{
				MessageBox.Show("The email has not been sent.  Error message: " + ex.Message,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Information);
				return false;
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
