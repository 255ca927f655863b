/*
 * Shows the closing page of the mail merge wizard: it summarises the run from data held by the
 * host form and writes a single HTML report per run. Both Load and VisibleChanged call
 * MailMergeFinish_Load, which fills the summary and then, unless the shared flag
 * clsMailMergeFunctions.bReportCreated is set, calls CreateReport. CreateReport fills the
 * placeholders of an HTML template with settings and run data, and CreateFile writes the result to
 * a time-stamped file, shows the report link and sets the flag. The report link opens that file in
 * a browser, and Start Again returns to the first step and clears the flag so the next run gets
 * its own report.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Data;
using System.Text;

namespace MailMergePRO
{
	/// <summary>
	/// The page must run as an MDI child of a WizardHostForm, because every run value is read
	/// through a cast of MdiParent to that type.
	/// </summary>
	public class MailMergeFinish : BaseWizardForm
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label lblResult;
        private System.Windows.Forms.Label lblNotSent;
        private System.Windows.Forms.TextBox txtNotSent;
        private System.Windows.Forms.Label lblTimeTaken;
        private System.Windows.Forms.LinkLabel llblReport;
        private System.Windows.Forms.LinkLabel linkLabel1;
        private System.Windows.Forms.LinkLabel llblStart;
        private System.Windows.Forms.Label label3;
		private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Stays empty until CreateFile has run; the report link handler passes whatever it holds
        /// to the browser.
        /// </summary>
        String strReportFile = "";
		public MailMergeFinish()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if ( components != null ) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.lblResult = new System.Windows.Forms.Label();
            this.lblNotSent = new System.Windows.Forms.Label();
            this.txtNotSent = new System.Windows.Forms.TextBox();
            this.lblTimeTaken = new System.Windows.Forms.Label();
            this.llblReport = new System.Windows.Forms.LinkLabel();
            this.linkLabel1 = new System.Windows.Forms.LinkLabel();
            this.llblStart = new System.Windows.Forms.LinkLabel();
            this.label3 = new System.Windows.Forms.Label();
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
            this.lblTitle.Text = "";
            // 
            // picLogo
            // 
            this.picLogo.Location = new System.Drawing.Point(614, 8);
            this.picLogo.Name = "picLogo";
            // 
            // lblDesc
            // 
            this.lblDesc.Name = "lblDesc";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(184, 264);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(344, 24);
            this.label1.TabIndex = 77;
            this.label1.Text = "To send Newsletter again, click";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(184, 304);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(344, 24);
            this.label2.TabIndex = 76;
            this.label2.Text = "To close this wizard, click Finish.";
            // 
            // lblResult
            // 
            this.lblResult.Location = new System.Drawing.Point(184, 88);
            this.lblResult.Name = "lblResult";
            this.lblResult.Size = new System.Drawing.Size(504, 16);
            this.lblResult.TabIndex = 75;
            this.lblResult.Text = "You have successfully finished CYVETO Email Merge Wizard.";
            // 
            // lblNotSent
            // 
            this.lblNotSent.Location = new System.Drawing.Point(184, 144);
            this.lblNotSent.Name = "lblNotSent";
            this.lblNotSent.Size = new System.Drawing.Size(112, 40);
            this.lblNotSent.TabIndex = 80;
            this.lblNotSent.Text = "Emails not sent:   ( See log for errors)";
            this.lblNotSent.Visible = false;
            // 
            // txtNotSent
            // 
            this.txtNotSent.Location = new System.Drawing.Point(304, 144);
            this.txtNotSent.Multiline = true;
            this.txtNotSent.Name = "txtNotSent";
            this.txtNotSent.ReadOnly = true;
            this.txtNotSent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtNotSent.Size = new System.Drawing.Size(352, 40);
            this.txtNotSent.TabIndex = 81;
            this.txtNotSent.Text = "";
            this.txtNotSent.Visible = false;
            // 
            // lblTimeTaken
            // 
            this.lblTimeTaken.Location = new System.Drawing.Point(184, 112);
            this.lblTimeTaken.Name = "lblTimeTaken";
            this.lblTimeTaken.Size = new System.Drawing.Size(496, 24);
            this.lblTimeTaken.TabIndex = 82;
            // 
            // llblReport
            // 
            this.llblReport.Location = new System.Drawing.Point(352, 224);
            this.llblReport.Name = "llblReport";
            this.llblReport.Size = new System.Drawing.Size(144, 23);
            this.llblReport.TabIndex = 83;
            this.llblReport.TabStop = true;
            this.llblReport.Text = "Email Process Report";
            this.llblReport.Visible = false;
            this.llblReport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llblReport_LinkClicked);
            // 
            // linkLabel1
            // 
            this.linkLabel1.Location = new System.Drawing.Point(536, 224);
            this.linkLabel1.Name = "linkLabel1";
            this.linkLabel1.TabIndex = 0;
            // 
            // llblStart
            // 
            this.llblStart.Location = new System.Drawing.Point(344, 264);
            this.llblStart.Name = "llblStart";
            this.llblStart.Size = new System.Drawing.Size(72, 23);
            this.llblStart.TabIndex = 84;
            this.llblStart.TabStop = true;
            this.llblStart.Text = "Start Again";
            this.llblStart.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llblStart_LinkClicked);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(184, 224);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(344, 24);
            this.label3.TabIndex = 85;
            this.label3.Text = "To see the the result report, click";
            // 
            // MailMergeFinish
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(686, 451);
            this.Controls.Add(this.llblReport);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.llblStart);
            this.Controls.Add(this.txtNotSent);
            this.Controls.Add(this.lblTimeTaken);
            this.Controls.Add(this.lblNotSent);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.lblResult);
            this.Name = "MailMergeFinish";
            this.Load += new System.EventHandler(this.MailMergeFinish_Load);
            this.VisibleChanged += new System.EventHandler(this.MailMergeFinish_Load);
            this.Controls.SetChildIndex(this.lblResult, 0);
            this.Controls.SetChildIndex(this.label2, 0);
            this.Controls.SetChildIndex(this.label1, 0);
            this.Controls.SetChildIndex(this.lblNotSent, 0);
            this.Controls.SetChildIndex(this.lblTimeTaken, 0);
            this.Controls.SetChildIndex(this.txtNotSent, 0);
            this.Controls.SetChildIndex(this.llblStart, 0);
            this.Controls.SetChildIndex(this.pictureBox2, 0);
            this.Controls.SetChildIndex(this.picBackGround, 0);
            this.Controls.SetChildIndex(this.picLogo, 0);
            this.Controls.SetChildIndex(this.lblTitle, 0);
            this.Controls.SetChildIndex(this.lblDesc, 0);
            this.Controls.SetChildIndex(this.label3, 0);
            this.Controls.SetChildIndex(this.llblReport, 0);
            this.ResumeLayout(false);

        }

		#endregion

		/// <summary>
		/// Load to screen
		/// </summary>
		private void MailMergeFinish_Load(object sender, System.EventArgs e)
		{
			// Because VisibleChanged also calls this handler, it runs again whenever the page is
			// shown or hidden, so the title and summary are refreshed each time.
			lblTitle.Text = "Finish CYVETO Email Merge PRO! Wizard";
			lblDesc.Text = "";
            loadSummary();
            // The shared flag keeps repeated Load and VisibleChanged calls from writing one report
            // file per call.
            if(!clsMailMergeFunctions.bReportCreated)
            {
                CreateReport();
            }
		}


		private void CreateReport()
		{
			// String.Replace changes every copy of a placeholder, so the template may use each one
			// several times; placeholders the template lacks are skipped without error.
			string body = GetBody();
            body = body.Replace("«subject»",clsSettings.GetHashValue("EmailSubject"));
            // These values come from the host form under fixed keys, and ToString is called on
            // each one, so every key must hold a value before the report is built.
            body = body.Replace("«started»",((WizardHostForm)MdiParent).GetData("TimeStarted").ToString());
            body = body.Replace("«finished»",((WizardHostForm)MdiParent).GetData("TimeEnded").ToString());
            body = body.Replace("«mergeserver»",System.Environment.MachineName);
            body = body.Replace("«mailserver»",clsSettings.GetHashValue("MailServer"));
            body = body.Replace("«totalcount»",((WizardHostForm)MdiParent).GetData("TotalCount").ToString());
            body = body.Replace("«sent»",((WizardHostForm)MdiParent).GetData("NoOfEmailsSent").ToString());
            body = body.Replace("«notsent»",((WizardHostForm)MdiParent).GetData("ErrorEmails").ToString());
            body = body.Replace("«error»",((WizardHostForm)MdiParent).GetData("ResultMessage").ToString());
            body = body.Replace("«newsletter»",clsSettings.GetHashValue("Newsletter"));
            body = body.Replace("«noticesent»",clsSettings.GetHashValue("SendAlert"));
            body = body.Replace("«operator»",clsSettings.GetHashValue("Operator"));
            body = body.Replace("«operatoremail»",clsSettings.GetHashValue("OperatorEmail"));
            body = body.Replace("«fromemail»",clsSettings.GetHashValue("EmailFrom"));
            body = body.Replace("«repliesemail»",clsSettings.GetHashValue("RepliesTo"));
            body = body.Replace("«attach»",clsSettings.GetHashValue("EmailAttach"));
            // Stays empty if the setting lookup below throws.
            String strEmailFormat = "";
			try
			{
				// If reading or lowering the setting throws, the message is shown and «format» is
				// replaced by an empty string.
				if(clsSettings.GetHashValue("EmailHTMLFormat").ToLower() == "true")
				{
					strEmailFormat = "HTML";
				}
				else
				{
					strEmailFormat = "Text";
				}
			}
			catch(Exception err)
			{
				MessageBox.Show(err.Message);
			}
            body = body.Replace("«format»",strEmailFormat);

            // Any value other than "false" (in any case) uses the table name; only "false" uses
            // the SQL text.
            if(clsSettings.GetHashValue("SelectTable").ToLower() != "false")
            {
                body = body.Replace("«tablesql»", clsSettings.GetHashValue("EmailTableName"));
            }
            else
            {
                body = body.Replace("«tablesql»", clsSettings.GetHashValue("SQL"));
            }
            // Written only after every placeholder has been replaced, so the file holds the
            // finished report.
            CreateFile(body);
		}
        private bool CreateFile(string strContent)
        {
            // This never becomes false after it is set; if writing throws, the exception leaves
            // the method before the flag is set, so the next Load tries again.
            bool success = false;
            // Time parts are not zero-padded, so month 3 and second 7 appear as "_3_" and "_7",
            // and names do not sort by time.
            strReportFile = Application.StartupPath + "\\Report\\Report_" + DateTime.Now.Year.ToString() + "_" + DateTime.Now.Month.ToString()+ "_" + DateTime.Now.Day.ToString() + "_" + DateTime.Now.Hour.ToString() + "_" + DateTime.Now.Minute.ToString() + "_" + DateTime.Now.Second.ToString() + ".htm";
             
            // A failure to create the folder is shown in a message box, and the write below still
            // runs.
            DirectoryInfo dir = new DirectoryInfo(Application.StartupPath + "\\Report");
            try
            {
                if(!dir.Exists)
                {
                    System.IO.Directory.CreateDirectory(Application.StartupPath + "\\Report");    
                }
            }            
            catch(Exception err)
            {
                MessageBox.Show(err.Message);
            }
            FileStream fs;
            // CreateNew throws if the file already exists, so two reports in the same second
            // cannot share a name.
            fs = new FileStream(strReportFile, FileMode.CreateNew);
            // StreamWriter writes UTF-8 by default, so the report is saved in a different encoding
            // from the UTF-7 template.
            StreamWriter mySW = new StreamWriter (fs);
            mySW.Write(strContent);
            mySW.Flush();
            mySW.Close();
            success = true;
            // The report link appears only after the file is written.
            llblReport.Visible = true;
            clsMailMergeFunctions.bReportCreated = success;
            return success;
        }
		/// <summary>
		/// Read the report body from the default template
		/// </summary>
		private string GetBody()
		{
		
			// The leading backslash joins this name directly to Application.StartupPath, which has
			// no trailing separator.
			string fileName = @"\EmailProcessResult.htm";
			// The template is decoded as UTF-7, so the «» placeholders only match if the file is
			// stored that way.
			StreamReader sr = new StreamReader(Application.StartupPath + fileName, System.Text.Encoding.UTF7);

			string strContent = string.Empty;
			strContent = sr.ReadToEnd();
			sr.Close();
			return strContent; 
		}

        /// <summary>
        /// Load Summary
        /// </summary>
        private void loadSummary()
        {
            // A negative count is treated like zero by the final else branch.
            int defaultcount = Convert.ToInt32(((WizardHostForm)MdiParent).GetData("TotalCount"));
            // Convert.ToInt32 turns a null value into 0, so a run that never stored TotalCount
            // also shows "No emails to send."
            if(defaultcount == 0)
            {
                lblResult.Text = "No emails to send.";
                lblTimeTaken.Visible = false;
                lblNotSent.Visible = false;
                txtNotSent.Visible = false;
                return;
            }
            else if (defaultcount > 0 )
            {
                // If any of the three values is missing or fails, the page falls back to the same
                // display as a count of zero.
                try
                {
                    lblResult.Text = ((WizardHostForm)MdiParent).GetData("ResultMessage").ToString();
                    lblTimeTaken.Text = ((WizardHostForm)MdiParent).GetData("TimeTaken").ToString();
                    // The list of failed addresses arrives as one string; an empty string means
                    // every email was sent.
                    txtNotSent.Text = ((WizardHostForm)MdiParent).GetData("ErrorEmails").ToString();
                }
                catch
                {
                    lblResult.Text = "No emails to send.";
                    lblTimeTaken.Visible = false;
                    lblNotSent.Visible = false;
                    txtNotSent.Visible = false;
                    return;
                }
                // The not-sent list and its label are shown only when at least one address failed.
                if(txtNotSent.Text.Length == 0)
                {
                    lblNotSent.Visible = false;
                    txtNotSent.Visible = false;
                }
                else
                {
                    lblNotSent.Visible = true;
                    txtNotSent.Visible = true;
                }
                // The time is shown only on this path, that is, when the count is positive and all
                // three values were read.
                lblTimeTaken.Visible = true;
            }
            else
            {
                lblResult.Text = "No emails to send.";
                lblTimeTaken.Visible = false;
                lblNotSent.Visible = false;
                txtNotSent.Visible = false;
            }
        }

        /// <summary>
        /// Before any report exists, strReportFile is empty and the browser is started with no
        /// file.
        /// </summary>
        private void llblReport_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // The report path goes to the browser with the system's separator: Mono's argument
                // parsing takes a backslash as an escape.
                System.Diagnostics.Process.Start("IExplore",strReportFile.Replace('\\', Path.DirectorySeparatorChar));
            }
            catch(Exception err)
            {
                // If the browser cannot be started, a warning is shown and the page stays as it
                // is.
                MessageBox.Show("Error -" + err.Message,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Warning);
            }
            
        }

        /// <summary>
        /// The wizard returns to step one through the host form reached by ParentForm, not
        /// MdiParent.
        /// </summary>
        private void llblStart_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            // Hidden until the next run's report is written.
            llblReport.Visible =false;
            ((WizardHostForm)ParentForm).gotoStep1(sender,e);
            // Cleared after gotoStep1 so that the next visit to this page writes a new report for
            // the new run.
            clsMailMergeFunctions.bReportCreated = false;
        }
	}
}
