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


		private void btnSend_Click(object sender, System.EventArgs e)
		{
			if(!validateEmail())
				return;

			// The sender, subject, format, attachments and body all come from the stored settings.
			// Only the recipient comes from this form. Convert.ToBoolean throws if EmailHTMLFormat
			// is not "True" or "False" in some casing.
			if(Send_Email(GetBody(),clsSettings.GetHashValue("EmailFrom"),clsSettings.GetHashValue("EmailSubject"),
				Convert.ToBoolean(clsSettings.GetHashValue("EmailHTMLFormat")),clsSettings.GetHashValue("EmailAttach")))
			{
				MessageBox.Show("The email has been successfully sent to " + txtEmailAddress.Text,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Information);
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
				// The response is decoded as ASCII, so non-ASCII characters in the page do not
				// come through as written.
				objReader = new StreamReader(httpWebResponse1.GetResponseStream(), System.Text.Encoding.ASCII);
			}
			else
			{
				//get the body from the file path
				objReader = System.IO.File.OpenText(myBody);
			}

			//String content of the newsletter
			string sBody = string.Empty;			
			// Exceptions from reading or fetching the body are not caught here or in
			// btnSend_Click.
			sBody = objReader.ReadToEnd();
			objReader.Close();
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
						Mmessage.Attachments.Add ( new MailAttachment(@txtAttachFilePath));
					}
					//spliting the attachment paths seperated by ";" and attach files
					else
					{
						char[] splitter = {';'};
						string[] sAttachments ;
						sAttachments = txtAttachFilePath.Split(splitter);
						for(int i=0;i<sAttachments.Length;++i)
						{                
							Mmessage.Attachments.Add ( new MailAttachment(sAttachments[i].ToString()));
						}
					}

				}
				//set the SMTP server
				SmtpMail.SmtpServer = clsSettings.GetHashValue("MailServer");

				//send the email message
				SmtpMail.Send(Mmessage); ;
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
