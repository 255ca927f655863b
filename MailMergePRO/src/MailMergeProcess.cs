/*
 * Runs the sending step of a mail-merge wizard. A click on the multi-purpose button calls process,
 * which reads the saved settings and checks the previous run's status log to decide whether to
 * resume. It then reads rows from an OLE DB or SQL Server source, fills each «field» token in the
 * message body from the row and sends one mail per row through Send_Email. Progress goes to labels
 * and a progress bar. Application.DoEvents inside the row loop lets a Stop click set the shared
 * boolExitWhile flag, which the loop checks before each row. A finished run stores its counts,
 * times and failed addresses in the host form for the finish step.
 */
namespace MailMergePRO
{
    using System;
    using System.IO;
    using System.Net;
    using System.Data;
    using System.Text;
    using System.Drawing;
    using System.Data.OleDb;
    using System.Data.SqlClient;
    using System.Text.RegularExpressions;
    using System.Windows.Forms;
    using System.Web.Mail;
    using Microsoft.Win32;
    using System.ComponentModel;
    using System.Drawing.Design;

    /// <summary>
    /// The header controls pictureBox2, picBackGround, lblTitle, picLogo and lblDesc are declared
    /// on BaseWizardForm; InitializeComponent here only renames, resizes or retitles them.
    /// </summary>
    public class MailMergeProcess : BaseWizardForm
    { 
        #region Member Variables
            private System.Windows.Forms.GroupBox groupBox1;
            private System.Windows.Forms.Label lblSending;
            private System.Windows.Forms.Label lblPercent;
            private System.Windows.Forms.Label lblhiddenTotalCount;
            private System.Windows.Forms.Label lblCount;
            private System.Windows.Forms.Label lblEmail;
            private System.Windows.Forms.Label lblTimeTaken;
            private System.Windows.Forms.ProgressBar progressBar1;
            private System.Windows.Forms.Label lblResult;
            private System.Windows.Forms.Timer tmrTimeTaken;
            private System.Windows.Forms.Label lblNote;
            /// <summary>
            /// This button has three roles, chosen by its Text: "Send Now" starts a run after a
            /// time-estimate prompt, "Stop" asks a running loop to halt, and "Start" runs again
            /// without the estimate prompt.
            /// </summary>
            private System.Windows.Forms.Button btnStop;
            /// <summary> 
            /// Required designer variable.
            /// </summary>
            /// 
            private System.ComponentModel.IContainer components = null;
            /// <summary>
            /// Load sets this flag and every VisibleChanged clears it, so the first visibility
            /// change after loading keeps the labels and any later one resets them.
            /// </summary>
            private bool boolFormLoaded = false;
            /// <summary>
            /// Stop request shared by the click handlers and the row loop in process; the loop
            /// reads it only before sending to a row, then clears it and returns false.
            /// </summary>
            private bool boolExitWhile = false;

        #endregion
            public MailMergeProcess()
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
                // components owns the timer that was created with it, so disposing components
                // disposes that timer as well.
                if( disposing && (components != null) )
                {
                    components.Dispose();
                    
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
                this.components = new System.ComponentModel.Container();
                this.groupBox1 = new System.Windows.Forms.GroupBox();
                this.btnStop = new System.Windows.Forms.Button();
                this.lblSending = new System.Windows.Forms.Label();
                this.lblPercent = new System.Windows.Forms.Label();
                this.lblhiddenTotalCount = new System.Windows.Forms.Label();
                this.lblCount = new System.Windows.Forms.Label();
                this.lblEmail = new System.Windows.Forms.Label();
                this.lblTimeTaken = new System.Windows.Forms.Label();
                this.progressBar1 = new System.Windows.Forms.ProgressBar();
                this.lblResult = new System.Windows.Forms.Label();
                this.tmrTimeTaken = new System.Windows.Forms.Timer(this.components);
                this.lblNote = new System.Windows.Forms.Label();
                this.groupBox1.SuspendLayout();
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
                this.lblTitle.Text = "Send Newsletter - Processing...";
                // 
                // picLogo
                // 
                this.picLogo.Location = new System.Drawing.Point(614, 8);
                this.picLogo.Name = "picLogo";
                // 
                // lblDesc
                // 
                this.lblDesc.Name = "lblDesc";
                this.lblDesc.Text = "Process sending bulk emails.";
                // 
                // groupBox1
                // 
                this.groupBox1.Controls.Add(this.btnStop);
                this.groupBox1.Controls.Add(this.lblSending);
                this.groupBox1.Controls.Add(this.lblPercent);
                this.groupBox1.Controls.Add(this.lblhiddenTotalCount);
                this.groupBox1.Controls.Add(this.lblCount);
                this.groupBox1.Controls.Add(this.lblEmail);
                this.groupBox1.Controls.Add(this.lblTimeTaken);
                this.groupBox1.Controls.Add(this.progressBar1);
                this.groupBox1.Location = new System.Drawing.Point(184, 128);
                this.groupBox1.Name = "groupBox1";
                this.groupBox1.Size = new System.Drawing.Size(448, 240);
                this.groupBox1.TabIndex = 86;
                this.groupBox1.TabStop = false;
                // 
                // btnStop
                // 
                this.btnStop.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
                this.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.System;
                this.btnStop.Location = new System.Drawing.Point(360, 112);
                this.btnStop.Name = "btnStop";
                this.btnStop.Size = new System.Drawing.Size(72, 23);
                this.btnStop.TabIndex = 75;
                this.btnStop.Text = "Send Now";
                this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
                // 
                // lblSending
                // 
                this.lblSending.Location = new System.Drawing.Point(56, 32);
                this.lblSending.Name = "lblSending";
                this.lblSending.Size = new System.Drawing.Size(48, 16);
                this.lblSending.TabIndex = 72;
                // 
                // lblPercent
                // 
                this.lblPercent.BackColor = System.Drawing.SystemColors.Control;
                this.lblPercent.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
                this.lblPercent.ForeColor = System.Drawing.Color.Black;
                this.lblPercent.Location = new System.Drawing.Point(40, 152);
                this.lblPercent.Name = "lblPercent";
                this.lblPercent.Size = new System.Drawing.Size(136, 16);
                this.lblPercent.TabIndex = 71;
                this.lblPercent.Text = "0 % ";
                // 
                // lblhiddenTotalCount
                // 
                this.lblhiddenTotalCount.Location = new System.Drawing.Point(296, 128);
                this.lblhiddenTotalCount.Name = "lblhiddenTotalCount";
                this.lblhiddenTotalCount.Size = new System.Drawing.Size(48, 16);
                this.lblhiddenTotalCount.TabIndex = 70;
                this.lblhiddenTotalCount.Visible = false;
                // 
                // lblCount
                // 
                this.lblCount.Location = new System.Drawing.Point(40, 176);
                this.lblCount.Name = "lblCount";
                this.lblCount.Size = new System.Drawing.Size(152, 16);
                this.lblCount.TabIndex = 69;
                this.lblCount.Text = "0 email sent";
                // 
                // lblEmail
                // 
                this.lblEmail.Location = new System.Drawing.Point(112, 32);
                this.lblEmail.Name = "lblEmail";
                this.lblEmail.Size = new System.Drawing.Size(288, 16);
                this.lblEmail.TabIndex = 65;
                // 
                // lblTimeTaken
                // 
                this.lblTimeTaken.Location = new System.Drawing.Point(40, 200);
                this.lblTimeTaken.Name = "lblTimeTaken";
                this.lblTimeTaken.Size = new System.Drawing.Size(392, 23);
                this.lblTimeTaken.TabIndex = 60;
                this.lblTimeTaken.Text = "Time taken: 0 sec";
                // 
                // progressBar1
                // 
                this.progressBar1.Location = new System.Drawing.Point(11, 56);
                this.progressBar1.Name = "progressBar1";
                this.progressBar1.Size = new System.Drawing.Size(429, 40);
                this.progressBar1.Step = 5;
                this.progressBar1.TabIndex = 54;
                // 
                // lblResult
                // 
                this.lblResult.Location = new System.Drawing.Point(184, 85);
                this.lblResult.Name = "lblResult";
                this.lblResult.Size = new System.Drawing.Size(432, 19);
                this.lblResult.TabIndex = 85;
                this.lblResult.Text = "Email Merge engine is sending emails....";
                // 
                // tmrTimeTaken
                // 
                this.tmrTimeTaken.Interval = 200;
                
                // 
                // lblNote
                // 
                this.lblNote.Location = new System.Drawing.Point(184, 112);
                this.lblNote.Name = "lblNote";
                this.lblNote.Size = new System.Drawing.Size(448, 16);
                this.lblNote.TabIndex = 88;
                // 
                // MailMergeProcess
                // 
                this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
                this.ClientSize = new System.Drawing.Size(686, 451);
                this.Controls.Add(this.lblNote);
                this.Controls.Add(this.groupBox1);
                this.Controls.Add(this.lblResult);
                this.Name = "MailMergeProcess";
                this.Load += new System.EventHandler(this.MailMergeProcess_Load);
                this.VisibleChanged += new System.EventHandler(this.MailMergeProcess_VisibleChanged);
                this.Controls.SetChildIndex(this.lblResult, 0);
                this.Controls.SetChildIndex(this.groupBox1, 0);
                this.Controls.SetChildIndex(this.lblNote, 0);
                this.Controls.SetChildIndex(this.pictureBox2, 0);
                this.Controls.SetChildIndex(this.picBackGround, 0);
                this.Controls.SetChildIndex(this.picLogo, 0);
                this.Controls.SetChildIndex(this.lblTitle, 0);
                this.Controls.SetChildIndex(this.lblDesc, 0);
                this.groupBox1.ResumeLayout(false);
                this.ResumeLayout(false);

            }
            #endregion

        #region Menu Clicks and Form events
            /// <summary>
            /// Setting boolFormLoaded here makes the next VisibleChanged skip its label reset once.
            /// </summary>
            private void MailMergeProcess_Load(object sender, System.EventArgs e)
            {//Load
                lblResult.Text = "Click 'Finish' to send emails after selecting proceed";
                boolFormLoaded = true;
                btnStop.Enabled = true;
            }//Load
            /// <summary>
            /// Runs one whole merge: picks the status log, decides where to resume, walks every row
            /// of the table or query, sends one mail per row, then stores the results for the
            /// finish step. Returns false when the user declines the resume prompt, presses Stop or
            /// a row cannot be read or merged; the caller then stays on this step.
            /// </summary>
            private bool process()
            {
                // Every log path below is built from the application's startup folder.
                clsMailMergeFunctions.CreateFolder(Application.StartupPath);
                // strFileName is the status log that is read back below; if it is not an .xml
                // path, the newly created file is used instead.
                string strFileName = clsMailMergeFunctions.GetLastAccessedFile(Application.StartupPath);
                // A non-empty resume log turns on resume mode, in which each row's address is
                // checked with HasBeenSent before it is sent.
                string strResumeLogFileName = clsMailMergeFunctions.strResumeLog;
                string strResumeStatusMessage = "Started from the beginning";
                if (strResumeLogFileName.Length > 0)
                {
                    strResumeStatusMessage = "Resumed";
                    // Cancel returns before any new log file is created or any connection is
                    // opened.
                    if (MessageBox.Show("You are just about to resume the previous email merge. Resumed process will be slower than the normal one because each email will be checked against sent emails. Do you want to proceed?", "Prosess - Resume previous Email Merge", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) == DialogResult.Cancel)
                    {
                        // Nothing runs, so the button offers the send again rather than a Stop.
                        btnStop.Text = "Send Now";
                        return false;
                    }
                }

                // The file that this run writes to; every Send_Email and UpdateStatusXML call
                // below is given strNewFileName.
                string strNewFileName = clsMailMergeFunctions.CreateFile(Application.StartupPath);
                // Case-insensitive test for ".xml" anywhere in the name, since both sides are
                // upper-cased first.
                if(strFileName.ToUpper().IndexOf(".XML")==-1)
                {
                    strFileName = strNewFileName;
                }

                bool bResult = false;
                string strMessage = string.Empty;
                tmrTimeTaken.Stop();
                System.DateTime timeStarted, timeEnded;
                // timeStarted feeds the elapsed-time label on each row and is stored as
                // TimeStarted at the end.
                timeStarted = System.DateTime.Now;
                System.TimeSpan ts = new System.TimeSpan(0);
                lblPercent.BackColor = Color.Transparent;
                lblPercent.BringToFront();

                // Settings are read once per run. EmailHTMLFormat goes through Convert.ToBoolean,
                // so text other than true or false (in any case) throws here, before any
                // connection is opened.
                string strDBConnectionString = clsSettings.GetHashValue("EmailDatabase");
                string strEmailField = clsSettings.GetHashValue("EmailTableField_Email");
                string strEmailFrom = clsSettings.GetHashValue("EmailFrom");
                string strEmailSubject = clsSettings.GetHashValue("EmailSubject");
                bool bHTMLFormat = Convert.ToBoolean(clsSettings.GetHashValue("EmailHTMLFormat"));
                string strEmailAttach = clsSettings.GetHashValue("EmailAttach");

                string strSQL = string.Empty;
				int intTotalCount;
                // Single-comma separator, used both for the status log fields and for the token
                // lists below.
                char[] c = new char[1]; c[0] = ',';

                //Email address in Log File start

                string[] strArrayLog = clsEmailLogWriter.ReadStatusXML(strFileName).Split(c);
                // The status log comes back as comma-separated fields. Index 0 is the run state
                // ("", "Canceled" or "Completed"), 1 the total, 2 the number already sent, and 3
                // is shown after "sent at".
                string strTotalEmailText = "\nTotal number of emails: " + strArrayLog[1] + ".";
                int intTotalNumberofEmail = 0;
                // An empty total leaves intTotalNumberofEmail at 0 and cuts the total sentence
                // down to a full stop.
                if (strArrayLog[1] == "")
                {//nothing
                    strTotalEmailText = ".";
                }
                else if (strArrayLog[1]!="" && strArrayLog[2] != "")
                {//current
                    // Remaining count for the prompt. For example, a total of 500 with 120 sent
                    // gives 380.
                    intTotalNumberofEmail = Convert.ToInt32(strArrayLog[1]) - Convert.ToInt32(strArrayLog[2]);
                }

                //Email address in Log File end

                int intCurrentCount = 0;

                // Resume is offered only when the host's TotalCount equals the logged total as
                // text and the last run did not complete. For example, TotalCount 500 against a
                // logged "450" starts from row 0 with no prompt.
                if ((((WizardHostForm)this.MdiParent).GetData("TotalCount").ToString() == strArrayLog[1]) && (strArrayLog[0] != "Completed"))
                {
                    // An empty state means the previous run ended without being marked Completed.
                    if (strArrayLog[0] == "")
                    {//Not exited for reason
                        if (strArrayLog[2] != "")
                        {//Something sent
                            // Yes sets intCurrentCount, so that many leading rows are skipped by
                            // position in the loop.
                            if (MessageBox.Show("The last sending process has been stopped and \nonly " + strArrayLog[2] + " emails were sent at " + strArrayLog[3] + strTotalEmailText + "\n\nDo you want to send to the remaining " + intTotalNumberofEmail + " email addresses?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                            {
                                intCurrentCount = Convert.ToInt32(strArrayLog[2]);
                            }
                            else
                            {
                                // Answering No to this confirmation falls back to resuming. Only
                                // No followed by Yes starts from row 0.
                                if (MessageBox.Show("You have selected to start from the beginning. Are you sure you want to go ahead?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                                {
                                    intCurrentCount = Convert.ToInt32(strArrayLog[2]);
                                }
                            }
                        }
                        else
                        {//Nothing sent
                            intCurrentCount = 0;
                        }
                    }
                    else if (strArrayLog[0] == "Canceled")
                    {//User cancelled the process
                        // Same two-step choice as above, for a run whose state was logged as
                        // "Canceled".
                        if (MessageBox.Show("The last sending process has been canceled by user and \nonly " + strArrayLog[2] + " emails were sent at " + strArrayLog[3] + strTotalEmailText + "\n\nDo you want to send to the remaining " + intTotalNumberofEmail + " email addresses?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            intCurrentCount = Convert.ToInt32(strArrayLog[2]);
                        }
                        else
                        {
                            if (MessageBox.Show("You have selected to start from the beginning. Are you sure you want to go ahead?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                            {
                                intCurrentCount = Convert.ToInt32(strArrayLog[2]);
                            }
                        }
                    }
                }

                string strErrorEmails = string.Empty;
                // intTotalCount drives the progress percentage, the halfway alert mark and the
                // wording of the final message.
                intTotalCount = Convert.ToInt32(((WizardHostForm)this.MdiParent).GetData("TotalCount"));
                int intCount = 0;
                int intCountSentEmails = 0;
                // Writes the new log's starting entry with an empty state. It stays like that
                // unless the run reaches the "Completed" update, which is what lets the next run
                // offer a resume.
                clsEmailLogWriter.UpdateStatusXML(string.Empty, intTotalCount.ToString(), strResumeStatusMessage, strNewFileName);
                // Any SelectTable value other than "false" (in any case) reads the whole table
                // ordered by the email field. Resume skips rows by their position, so a custom SQL
                // query needs to return rows in a stable order for that to line up.
                if (clsSettings.GetHashValue("SelectTable").ToLower() != "false")
                {//created table
                    strSQL = "SELECT * FROM " + clsSettings.GetHashValue("EmailTableName") + " ORDER BY " + strEmailField;
                }
                else
                {//sql
                    strSQL = clsSettings.GetHashValue("SQL");
                }
                bool bSendAlert;
                // An empty SendAlert setting means no alerts; any other value must parse as a
                // boolean.
                if (clsSettings.GetHashValue("SendAlert") == "")
                {
                    bSendAlert = false;
                }
                else
                {
                    bSendAlert = Convert.ToBoolean(clsSettings.GetHashValue("SendAlert"));
                }
                // Header, body and footer are combined by GetBodyText according to the HTML flag.
                string strMessageHeader = clsMailMergeFunctions.sMessageHeader;
                string strMessageBody = clsMailMergeFunctions.sMessageBody;
                string strMessageFooter = clsMailMergeFunctions.sMessageFooter;

                //Set Email Body
                string strMailBody = clsSettings.GetBodyText(bHTMLFormat, strMessageHeader, strMessageBody, strMessageFooter);

                string strSelectTo = string.Empty;
                // The lazy pattern matches each «…» token as briefly as possible. For example,
                // "Dear «Name» of «City»" yields «Name» and «City».
                MatchCollection mc = Regex.Matches(strMailBody, "«.+?»");
                foreach (Match m in mc)
                {
                    // A token that is already in the list is not added again, so each column is
                    // looked up once per row.
                    if (strSelectTo.IndexOf(m.ToString()) == -1)
                    {
                        // Builds a comma-led list such as ",«Name»,«City»".
                        strSelectTo = strSelectTo + "," + m.ToString();
                    }
                }

                if (strSelectTo == "" || strSelectTo == null)
                {
                    strSelectTo = "";
                }
                else
                {
                    // Drops the leading comma, so ",«Name»,«City»" becomes "«Name»,«City»".
                    strSelectTo = strSelectTo.Substring(1, strSelectTo.Length - 1);

                }
                // The bracket-free copy gives the column names, such as "Name,City". The two
                // arrays are aligned by index only while no token text contains a comma.
                string strSelectToNoBrackets = strSelectTo.Replace("«", "").Replace("»", "");
                string[] strSelectToNoBracketsArray = strSelectToNoBrackets.Split(c);
                string[] strSelectToArray = strSelectTo.Split(c);
                string strFieldName = string.Empty;

                // The blSQLDB flag picks the provider: OLE DB here, SqlClient in the branch below.
                if (clsMailMergeFunctions.blSQLDB == false)
                {
                    // The connection is opened before the try, so a failure to connect is not
                    // handled by the catch below and leaves process as an exception.
                    OleDbConnection oleDBConnection = new OleDbConnection();
                    oleDBConnection.ConnectionString = strDBConnectionString;
                    oleDBConnection.Open();
                    OleDbCommand command = new OleDbCommand(strSQL, oleDBConnection);
                    try
                    {
                        OleDbDataReader dr = command.ExecuteReader();
                        while (dr.Read())
                        {//start
                            // intCount counts every row read, skipped ones included. It is the
                            // one-based row position used for resume, progress and log entries.
                            intCount++;
                            // Rows up to intCurrentCount were handled by the earlier run. For
                            // example, with intCurrentCount 120, row 121 is the first one sent.
                            if (intCount > intCurrentCount)
                            {
                                bool bResume = false;
                                if (strResumeLogFileName.Length > 0)
                                {//Has it been already sent
                                    // In resume mode, a row whose address is found among the sent
                                    // ones is skipped quietly and does not update the labels.
                                    bResume = clsSentEmailManager.HasBeenSent(dr[strEmailField].ToString());
                                }
                                if (!bResume)
                                {
                                    // A Stop click is seen only here, between rows. It returns
                                    // false without writing "Completed", so the log still allows a
                                    // resume later.
                                    if (boolExitWhile)
                                    {
                                        boolExitWhile = false;
                                        oleDBConnection.Close();
                                        return bResult;
                                    }
                                    lblSending.Text = "Sending to ";
                                    lblEmail.Text =  dr[strEmailField].ToString();
                                    // Elapsed time since timeStarted. Only its hour, minute and
                                    // second parts are shown.
                                    ts = System.DateTime.Now.Subtract(timeStarted);
                                    lblTimeTaken.Text = ts.Hours.ToString() + " hour(s), " + ts.Minutes.ToString() + " minute(s), " + ts.Seconds.ToString() + " second(s) taken.";
                                    // Integer percentage of the rows read. For example, row 121 of
                                    // 500 gives 24.2, which is truncated to 24.
                                    progressBar1.Value = (int)((float)intCount / (float)intTotalCount * 100);
                                    lblPercent.Text = progressBar1.Value.ToString() + "% done";
                                    // DoEvents repaints the labels and runs any pending Stop
                                    // click, whose handler sets boolExitWhile for the next row.
                                    Application.DoEvents();

                                    // GetBody returns the prepared body unless it is empty, in
                                    // which case it reloads the newsletter for this row.
                                    string strMergeString = GetBody(strMailBody);
                                    if (strSelectTo != "")
                                    {
                                        // Each token is replaced everywhere in the body by the
                                        // current row's column value.
                                        for (int i = 0; i <= strSelectToArray.Length - 1; i++)
                                        {
                                            strFieldName = strSelectToNoBracketsArray[i];
                                            // dr[strFieldName] throws for a token with no matching
                                            // column. The outer catch then stops the run.
                                            strMergeString = strMergeString.Replace(strSelectToArray[i], dr[strFieldName].ToString());
                                        }
                                    }
                                    // The row's address is passed as it was just shown in
                                    // lblEmail. A failed send appends that address and ";" to
                                    // strErrorEmails.
                                    if (Send_Email(intCount, lblEmail.Text, strMergeString, strEmailFrom, strEmailSubject, bHTMLFormat, strEmailAttach, strNewFileName, ""))
                                    {
                                        intCountSentEmails++;
                                    }
                                    else
                                    {
                                        strErrorEmails += lblEmail.Text + ";";
                                    }

                                    if (bSendAlert)
                                    {//Send alert mail
                                        // dblAlert is the percentage of one row, so 500 rows give
                                        // 0.2. intMark is integer half of the total, so 500 gives
                                        // 250 and 7 gives 3.
                                        double dblAlert = 100.0 / intTotalCount;
                                        int intMark = intTotalCount / 2;

                                        if (intCount == 1)
                                        {
                                            // Alert mails go to OperatorEmail through the same
                                            // Send_Email call, with the same attachments, logged
                                            // to the same run file and tagged by the notice text.
                                            // They are not added to intCountSentEmails.
                                            Send_Email(intCount, clsSettings.GetHashValue("OperatorEmail"), strEmailBodyTextAlert("Percentage Complete: " + dblAlert.ToString() + "%", intCountSentEmails, 1, intTotalCount, bHTMLFormat), strEmailFrom, "Email Merge PRO - " + dblAlert.ToString() + "% (" + strResumeStatusMessage + ")", bHTMLFormat, strEmailAttach, strNewFileName, "Email Merge PRO - " + dblAlert.ToString() + "%");
                                        }
                                        else if (intCount == intMark)
                                        {
                                            Send_Email(intCount, clsSettings.GetHashValue("OperatorEmail"), strEmailBodyTextAlert("Percentage Complete: 50%", intCountSentEmails, intCount, intTotalCount, bHTMLFormat), strEmailFrom, "Email Merge PRO - 50% (" + strResumeStatusMessage + ")", bHTMLFormat, strEmailAttach, strNewFileName, "Email Merge PRO - 50%");
                                        }
                                     }
                                     // Counts processed row positions, not successful sends.
                                     lblCount.Text = intCount.ToString() + " of " + intTotalCount.ToString() + " processed.";
                              }
                         }
                      }//start
                  }
                  catch (Exception ex)
                  {//error
                        // Any read or merge exception stops the run as Stop does: the status log
                        // stays unfinished, so the next Start offers to send the rest.
                        strErrorEmails += lblEmail.Text + ";";
                        // The connection is closed before the message box so that it is not held
                        // open while the dialog waits.
                        oleDBConnection.Close();
                        // lblEmail holds the last address that was shown, which is the failing row
                        // only if the failure came after that label was set.
                        MessageBox.Show("The sending process has been stopped at " + lblEmail.Text + ". System error message: " + ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        // "Start" makes the next click rerun process without the time-estimate
                        // prompt.
                        btnStop.Text = "Start";
                        return bResult;
                 }//error

                   oleDBConnection.Close();
                }//Access DB Else
                else if (clsMailMergeFunctions.blSQLDB == true)
                {//SQL DB
                    SqlConnection sqlConnection = new SqlConnection();
                    // Removes the OLE DB provider clause so the same stored connection string can
                    // be used with SqlConnection; only that exact text is stripped.
                    sqlConnection.ConnectionString = strDBConnectionString.Replace("Provider=SQLOLEDB.1;", "");
                    sqlConnection.Open();
                    SqlCommand command = new SqlCommand(strSQL, sqlConnection);
                    try
                    {
                        SqlDataReader dr = command.ExecuteReader();
                        // Same row loop as the OLE DB branch: skip by position and by sent check,
                        // honour Stop, merge the tokens, send, and raise alerts.
                        while (dr.Read())
                        {//start
                            intCount++;
                            if (intCount > intCurrentCount)
                            {
                                bool bResume = false;
                                if (strResumeLogFileName.Length > 0)
                                {//Has it been already sent
                                    bResume = clsSentEmailManager.HasBeenSent(dr[strEmailField].ToString());
                                }
                                if (!bResume)
                                {
                                    if (boolExitWhile)
                                    {//Return to normal
                                        boolExitWhile = false;
                                        sqlConnection.Close();
                                        return bResult;
                                    }
                                    lblSending.Text = "Sending to ";
                                    lblEmail.Text =  dr[strEmailField].ToString();
                                    ts = System.DateTime.Now.Subtract(timeStarted);
                                    lblTimeTaken.Text = ts.Hours.ToString() + " hour(s), " + ts.Minutes.ToString() + " minute(s), " + ts.Seconds.ToString() + " second(s) taken.";
                                    progressBar1.Value = (int)((float)intCount / (float)intTotalCount * 100);
                                    lblPercent.Text = progressBar1.Value.ToString() + "% done";
                                    Application.DoEvents();

                                    string strMergeString = GetBody(strMailBody);
                                    if (strSelectTo != "")
                                    {
                                        for (int i = 0; i <= strSelectToArray.Length - 1; i++)
                                        {
                                            strFieldName = strSelectToNoBracketsArray[i];
                                            strMergeString = strMergeString.Replace(strSelectToArray[i], dr[strFieldName].ToString());
                                        }
                                    }
                                    if (Send_Email(intCount, lblEmail.Text, strMergeString, strEmailFrom, strEmailSubject, bHTMLFormat, strEmailAttach, strNewFileName, ""))
                                    {
                                        intCountSentEmails++;
                                    }
                                    else
                                    {
                                        strErrorEmails += lblEmail.Text + ";";
                                    }

                                    if (bSendAlert)
                                    {//Send alert mail
                                        double dblAlert = 100.0 / intTotalCount;
                                        int intMark = intTotalCount / 2;

                                        if (intCount == 1)
                                        {
                                            Send_Email(intCount, clsSettings.GetHashValue("OperatorEmail"), strEmailBodyTextAlert("Percentage Complete: " + dblAlert.ToString() + "%", intCountSentEmails, 1, intTotalCount, bHTMLFormat), strEmailFrom, "Email Merge PRO - " + dblAlert.ToString() + "% (" + strResumeStatusMessage + ")", bHTMLFormat, strEmailAttach, strNewFileName, "Email Merge PRO - " + dblAlert.ToString() + "%");
                                        }
                                        else if (intCount == intMark)
                                        {
                                            Send_Email(intCount, clsSettings.GetHashValue("OperatorEmail"), strEmailBodyTextAlert("Percentage Complete: 50%", intCountSentEmails, intCount, intTotalCount, bHTMLFormat), strEmailFrom, "Email Merge PRO - 50% (" + strResumeStatusMessage + ")", bHTMLFormat, strEmailAttach, strNewFileName, "Email Merge PRO - 50%");
                                        }
                                    }
                                    lblCount.Text = intCount.ToString() + " of " + intTotalCount.ToString() + " processed.";
                                }
                            }
                        }//start
                    }
                    catch (Exception ex)
                    {//SQL Error
                        // The extra space after ";" does not change the failed count below,
                        // because that count splits on ';' alone.
                        strErrorEmails += lblEmail.Text + "; ";
                        sqlConnection.Close();
                        MessageBox.Show("The sending process has been stopped at " + lblEmail.Text + ". System error message: " + ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        btnStop.Text = "Start";
                        return bResult;
                    }//SQL Error

                    sqlConnection.Close();
                }//SQL DB
                else
                {
                    MessageBox.Show("Logic Error", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                  // intAdditionalEmails is this session's send count, and only in resume mode. It
                  // only changes how the final message is worded.
                  int intAdditionalEmails = 0;
                if(strResumeLogFileName.Length>0)
                {
                    intAdditionalEmails=intCountSentEmails;
                }
                // Only a run that went through every row gets here and is marked "Completed".
                clsEmailLogWriter.UpdateStatusXML("Completed", intTotalCount.ToString(), strResumeStatusMessage, strNewFileName);

                // Message choice. For example, a fresh run with 495 of 500 sent gives "495 emails
                // sent successfully . But 5 emails not sent."
                if (intCountSentEmails == intTotalCount)
                {
                    if (intAdditionalEmails > 0)
                    {
                        strMessage = intAdditionalEmails.ToString() + " additional emails sent successfully . Total number of emails sent " + intTotalCount.ToString() + "";
                    }
                    else
                    {
                        strMessage = intTotalCount.ToString() + " emails sent successfully .";
                    }
                }
                else if (intCountSentEmails > 0)
                {
                    
                    // Failed count comes from the number of ';' separators. For example,
                    // "a@x;b@y;" splits into 3 parts, giving 2.
                    if (intAdditionalEmails > 0)
                    {
                        strMessage = intAdditionalEmails.ToString() + " additional emails sent successfully . Total number of emails sent " + intTotalCount.ToString() + "";
                        // The failed addresses of this session, each followed by ";".
                        if (strErrorEmails != "")
                            strMessage = intAdditionalEmails.ToString() + " additional emails sent successfully . But " + Convert.ToString(strErrorEmails.Split(';').Length - 1) + " emails not sent.";
                    }
                    else
                    {
                        strMessage = intCountSentEmails.ToString() + " emails sent successfully . But " + Convert.ToString(intTotalCount - intCountSentEmails) + " emails not sent.";
                    }
                }
                else
                {// something wrong
                    // Nothing was sent, so the whole total is reported as not sent.
                    strMessage = Convert.ToString(intTotalCount - intCountSentEmails) + " emails not sent.";
                }
                if (bSendAlert)
                {//Send alert mail    
                    // The closing alert reports intCount, the number of rows read, as its row
                    // position.
                    Send_Email(intCount, clsSettings.GetHashValue("OperatorEmail"), strEmailBodyTextAlert("Percentage Complete: 100%", intCountSentEmails, intCount, intTotalCount, bHTMLFormat), strEmailFrom, "Email Merge PRO - 100% (" + strResumeStatusMessage + ")", bHTMLFormat, strEmailAttach, strNewFileName, "Email Merge PRO - 100%");
                }
                // process returns true only from this point.
                bResult = true;
                // ts was last set before the final row was sent, so these parts measure up to that
                // point, while TimeEnded below takes the current clock.
                int intHour = ts.Hours;
                int intMin = ts.Minutes;
                int intSec = ts.Seconds;
                ((WizardHostForm)this.MdiParent).StoreData("ResultMessage", strMessage);
                ((WizardHostForm)this.MdiParent).StoreData("TimeTaken", "Time taken: " + intHour + " hours, " + intMin + " minutes, " + intSec + " seconds");
                ((WizardHostForm)this.MdiParent).StoreData("ErrorEmails", strErrorEmails);
                ((WizardHostForm)this.MdiParent).StoreData("TimeStarted", timeStarted.ToString());
                ((WizardHostForm)this.MdiParent).StoreData("TimeEnded", System.DateTime.Now.ToString());
                ((WizardHostForm)this.MdiParent).StoreData("NoOfEmailsSent", intCountSentEmails.ToString());
                mySpeaker.TestSpeaker();
                
                // Resets the progress display so the step looks fresh if it is shown again.
                progressBar1.Value = 0;
                lblSending.Text = "";
                lblEmail.Text = "";
                lblTimeTaken.Text = "0 second taken.";
                lblPercent.Text = "0% done";
                lblCount.Text = "0 email sent";
                // After a true result the caller enables the button again straight away, before
                // moving to the finish step.
                btnStop.Enabled = false;
                return bResult;
            }

            /// <summary>
            /// Builds the operator's progress notice: this session's send count, the total, the
            /// given percentage text and the current time. It uses &lt;br&gt; line breaks for HTML
            /// and \n for text.
            /// </summary>
            private string strEmailBodyTextAlert(string strPercentage, int intSentCount, int intCount, int intTotal, bool boolHtmlFormat)
            {
                string strEmailTextAlert = string.Empty;
                if (boolHtmlFormat)
                {
                    strEmailTextAlert = "<br>Sent emails in this session: " + intSentCount.ToString() + "<br>Total Emails in the Database: " + intTotal.ToString() + "<br><br>" + strPercentage + "<br><br><br>----- Generated By CYVETO Email Merge PRO! -----<br>Date: " + System.DateTime.Now.ToString() + "<br>----- <a href='http://www.vendor.example/EmailMergePRO/' target='_blank'>www.vendor.example/EmailMergePRO/</a> -----<br><br><b>Mail merge HTML emails simply with <a href='http://www.vendor.example/EmailMergePRO/' target='_blank'>CYVETO Email Merge PRO!</a></b>";
                }
                else
                {//text type
                    strEmailTextAlert = "\nSent emails in this session: " + intSentCount.ToString() + "\nTotal Emails in the Database: " + intTotal.ToString() + "\n\n" + strPercentage + "\n\n\n----- Generated By CYVETO Email Merge PRO! -----\nDate: " + System.DateTime.Now.ToString() + "\n----- http://www.vendor.example/EmailMergePRO/ -----\n\nMail merge HTML emails simply with CYVETO Email Merge PRO!";
                }
                return strEmailTextAlert;
            }

            /// <summary>
            /// Sends one mail using System.Web.Mail and reports success. Any exception during
            /// building or sending is caught and written to the error log. In both cases one entry
            /// is added to the run log, with the row position, address, status and notice tag.
            /// </summary>
            private bool Send_Email(int intCount, string strEmailTo, string EmailMessage, string strEmailFrom, string strMessageSubject, bool bolHTMLFormat, string strAttachFilePath, string strNewFileName, string strNoticeMail)
            {
                bool bSendStatus = false;
                try
                {
                    MailMessage objMailMessage = new MailMessage();
                    objMailMessage.From = strEmailFrom;
                    objMailMessage.To = strEmailTo;
                    objMailMessage.Subject = strMessageSubject;
                    objMailMessage.Body = EmailMessage;

                    //Setup ReplyTo
                    string strReplyTo = clsSettings.GetHashValue("RepliesTo");
                    // An empty RepliesTo setting adds no reply-to header.
                    if (strReplyTo != string.Empty)
                    {
                        objMailMessage.Headers.Add("reply-to", strReplyTo);
                    }
                    if (bolHTMLFormat)
                        objMailMessage.BodyFormat = MailFormat.Html;
                    else
                        objMailMessage.BodyFormat = MailFormat.Text;


                    //Setup Attachments
                    if (strAttachFilePath != "")
                        foreach (string strAttachFile in strAttachFilePath.Split(';'))
                            if (strAttachFile.Trim() != "")
                                objMailMessage.Attachments.Add(new MailAttachment(strAttachFile.Trim()));

                    // The server is read from settings on each call, so a change to the settings
                    // applies to the next mail.
                    SmtpMail.SmtpServer = clsSettings.GetHashValue("MailServer");
                    SmtpMail.Send(objMailMessage);
                    // Reached only when SmtpMail.Send returned without throwing.
                    bSendStatus = true;

                }
                catch (Exception e)
                {
                    // The error log has a fixed name in the startup folder and is separate from
                    // the run log.
                    clsEmailLogWriter.AddErrorIntoXML(Application.StartupPath + "\\CYVETOEmailMergePRO_ErrorLog.xml", "Error", strEmailTo, strMessageSubject, e.Message, System.DateTime.Now.ToString());
                }
                // Written for failures as well as successes, with bSendStatus recording which one
                // it was.
                clsEmailLogWriter.AddSentIntoXML("EmailSent", strEmailTo, intCount, strNewFileName, bSendStatus, strNoticeMail);
                return bSendStatus;
            }

            /// <summary>
            /// Returns the prepared body if there is one. Otherwise it reads the Newsletter setting
            /// each time it is called. Read errors are not caught here; inside process they reach
            /// its catch and stop the run.
            /// </summary>
            private string GetBody(string strWhole)
            {
                if (strWhole != "")
                {
                    return strWhole;
                }
                else
                {
                    string strFilePath = clsSettings.GetHashValue("Newsletter");
                    StreamReader streamReader;
                    if (strFilePath.ToLower().IndexOf("http://") > -1)
                    {
                        HttpWebRequest httpReq;
                        HttpWebResponse httpRes;
                        httpReq = (HttpWebRequest)WebRequest.Create(strFilePath);
                        httpRes = (HttpWebResponse)httpReq.GetResponse();
                        streamReader = new StreamReader(httpRes.GetResponseStream(), System.Text.Encoding.UTF8);
                    }
                    else
                    {
                        streamReader = File.OpenText(strFilePath);
                    }
                    string strBody = streamReader.ReadToEnd();
                    // Closing the reader also closes the file or the web response under it.
                    streamReader.Close();
                    return strBody;
                }
            }



            /// <summary>
            /// No sets the stop flag, so a running loop halts before its next row; Yes ends the
            /// whole application.
            /// </summary>
            private void btnCancel_Click(object sender, System.EventArgs e)
            {
                if (MessageBox.Show("Do you want to exit CYVETO Email Merge PRO!?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                {
                    boolExitWhile = true;
                }
                else
                {
                    Application.Exit();
                }
            }
        #endregion

            /// <summary>
            /// Always lets the wizard leave this step in either direction.
            /// </summary>
            public override bool AboutToHide(bool GoingNext)
            {
                return true;
            }

            /// <summary>
            /// No cancels the close; Yes ends the whole application instead of closing only this
            /// form.
            /// </summary>
            private void MailMergeProcess_Closing(object sender, CancelEventArgs e)
            {
                if (MessageBox.Show("Do you want to exit CYVETO Email Merge PRO!?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                {
                    e.Cancel = true;
                }
                else
                {
                    Application.Exit();
                }
            }

            /// <summary>
            /// Resets the progress labels on a visibility change, except the first one after Load.
            /// </summary>
            private void MailMergeProcess_VisibleChanged(object sender, System.EventArgs e)
            {
                if (!boolFormLoaded)
                {
                    progressBar1.Value = 0;
                    lblEmail.Text = "";
                    lblPercent.Text = "0%";
                    lblCount.Text = "0 email sent.";
                    lblTimeTaken.Text = "0 sec";
                    lblSending.Text = "";
                }
                boolFormLoaded = false;
            }

            private void btnStop_Click(object sender, System.EventArgs e)
            {
                if (btnStop.Text == "Send Now")
                {
                    btnStop.Text = "Stop";
                    lblResult.Text = "Email Merge engine is sending emails....";
                    // Estimates five mails per second. For example, 600 rows give 120 seconds,
                    // shown as "2 minutes, 0 seconds".
                    double dblSecSend = double.Parse(((WizardHostForm)this.MdiParent).GetData("TotalCount").ToString()) / 5;
                    string strMinSend = Convert.ToString((short)(dblSecSend / 60));
                    string strSecSend = Convert.ToString((short)(dblSecSend % 60));
                    string strValidateSubject = string.Empty;
                    // Case-insensitive search for "test" anywhere in the subject, so "Latest news"
                    // also triggers the warning.
                    if (clsSettings.GetHashValue("EmailSubject").ToLower().IndexOf("test", 0) != -1)
                    {
                        strValidateSubject = "You still have the word 'Test' in the subject field.\n\n  And this can be a lengthy operation. Do you want to continue? \n\n";
                    }
                    else
                    {
                        strValidateSubject = "This can be a lengthy operation. Do you want to continue? \n\n";
                    }
                    // The confirmation appears only when the estimate is over 30 seconds, that is,
                    // more than 150 rows.
                    if (dblSecSend > 30)
                    {
                        if (System.Windows.Forms.MessageBox.Show(strValidateSubject + "              Estimated time: " + strMinSend + " minutes, " + strSecSend + " seconds", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                        {
                            btnStop.Text = "Send Now";
                            return;
                        }
                    }
                    // Repaints the new "Stop" caption before the long synchronous run begins.
                    Application.DoEvents();


                    btnStop.Enabled = true;

                    // process runs on the UI thread and returns only when the run ends. On false
                    // the button keeps the text set by process or by a Stop click.
                    if (process())
                    {
                        btnStop.Enabled = true;
                        btnStop.Text = "Send Now";
                        ((WizardHostForm)this.ParentForm).gotoStepFinish(sender, e);
                    }
                }
                else if (btnStop.Text == "Start")
                {
                    // Restart after a Stop or an error, without the estimate prompt.
                    btnStop.Text = "Stop";
                    if (process())
                    {
                        btnStop.Enabled = true;
                        btnStop.Text = "Send Now";
                        ((WizardHostForm)this.ParentForm).gotoStepFinish(sender, e);
                    }
                }
                else
                {
                    // This click is handled from within the loop's DoEvents. The loop sees the
                    // flag on its next row and returns false, leaving the caption "Start".
                    boolExitWhile = true;
                    btnStop.Text = "Start";
                }
            }
    }
}
