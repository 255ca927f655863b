/*
 * Collects the email-sending details for one wizard step: sender, optional reply-to address,
 * attachments, subject, mail server, mail format and the operator details for notice emails. Each
 * time the step is entered, the two drop-downs are filled from their address XML files and the
 * other fields come from clsSettings.GetHashValue. Leaving either drop-down writes the typed
 * address into its address file through AddNew. Moving on, or asking for a test send, runs
 * ValidateStepChecks first, including a TCP probe of the mail server. Only when every check passes
 * does updateXML write the fields into the settings XML file.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;

namespace MailMergePRO
{
   public class MailMergeStep3 : BaseWizardForm
   {
      private System.Windows.Forms.GroupBox groupBox1;
      private System.Windows.Forms.RadioButton rdHTML;
      private System.Windows.Forms.RadioButton rdText;
      private System.Windows.Forms.TextBox  txtMailServer;
      private System.Windows.Forms.Button btnAttachFile;
      /// <summary>
      /// Holds one or more attachment paths joined by ';'; the Browse handler appends to it and
      /// updateXML stores it as EmailAttach.
      /// </summary>
      private System.Windows.Forms.TextBox txtMailAttachment;
      private System.Windows.Forms.Label label21;
      private System.Windows.Forms.TextBox txtEmailSubject;
      private System.Windows.Forms.Button btnTestSend;
      private System.ComponentModel.IContainer components = null;
      private System.Windows.Forms.Button btnFromMore;
      private System.Windows.Forms.Button btnCheck;
      private System.Windows.Forms.GroupBox grSendNotice;
      private System.Windows.Forms.TextBox txtOperatorName;
      private System.Windows.Forms.Label lblOperatorName;
      private System.Windows.Forms.TextBox txtOperatorEmail;
      private System.Windows.Forms.Label lblEmailTo;
      /// <summary>
      /// Its state controls whether the operator name and email boxes are editable, and it is saved
      /// as the SendAlert setting.
      /// </summary>
      private System.Windows.Forms.CheckBox chkSendAlert;
      private System.Windows.Forms.ComboBox ddlEmailFrom;
      /// <summary>
      /// Starts disabled and hidden; chkReplies_CheckedChanged shows and enables it together with
      /// btnRepliesSentMore.
      /// </summary>
      private System.Windows.Forms.ComboBox ddlRepliesTo;
      private System.Windows.Forms.CheckBox chkReplies;
      private System.Windows.Forms.ToolTip toolTip1;
      private System.Windows.Forms.Label label1;
      private System.Windows.Forms.Label label2;
      private System.Windows.Forms.Label label3;
      private System.Windows.Forms.Button btnRepliesSentMore;

      public MailMergeStep3()
      {
         InitializeComponent();
      }

      /// <summary>
      /// Disposes the designer's component container, which owns toolTip1, before the base form is
      /// disposed.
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
         this.components = new System.ComponentModel.Container();
         this.groupBox1 = new System.Windows.Forms.GroupBox();
         this.rdHTML = new System.Windows.Forms.RadioButton();
         this.rdText = new System.Windows.Forms.RadioButton();
         this.txtMailServer = new System.Windows.Forms.TextBox();
         this.btnAttachFile = new System.Windows.Forms.Button();
         this.txtMailAttachment = new System.Windows.Forms.TextBox();
         this.ddlEmailFrom = new System.Windows.Forms.ComboBox();
         this.label21 = new System.Windows.Forms.Label();
         this.txtEmailSubject = new System.Windows.Forms.TextBox();
         this.btnTestSend = new System.Windows.Forms.Button();
         this.btnFromMore = new System.Windows.Forms.Button();
         this.btnCheck = new System.Windows.Forms.Button();
         this.grSendNotice = new System.Windows.Forms.GroupBox();
         this.txtOperatorEmail = new System.Windows.Forms.TextBox();
         this.lblEmailTo = new System.Windows.Forms.Label();
         this.txtOperatorName = new System.Windows.Forms.TextBox();
         this.lblOperatorName = new System.Windows.Forms.Label();
         this.chkSendAlert = new System.Windows.Forms.CheckBox();
         this.ddlRepliesTo = new System.Windows.Forms.ComboBox();
         this.chkReplies = new System.Windows.Forms.CheckBox();
         this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
         this.label1 = new System.Windows.Forms.Label();
         this.label2 = new System.Windows.Forms.Label();
         this.label3 = new System.Windows.Forms.Label();
         this.btnRepliesSentMore = new System.Windows.Forms.Button();
         this.groupBox1.SuspendLayout();
         this.grSendNotice.SuspendLayout();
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
         this.lblTitle.Text = "Email Details";
         // 
         // picLogo
         // 
         this.picLogo.Location = new System.Drawing.Point(614, 8);
         this.picLogo.Name = "picLogo";
         // 
         // lblDesc
         // 
         this.lblDesc.Name = "lblDesc";
         this.lblDesc.Text = "Enter details to setup the newsletter email";
         // 
         // groupBox1
         // 
         this.groupBox1.Controls.Add(this.rdHTML);
         this.groupBox1.Controls.Add(this.rdText);
         this.groupBox1.Location = new System.Drawing.Point(192, 243);
         this.groupBox1.Name = "groupBox1";
         this.groupBox1.Size = new System.Drawing.Size(312, 39);
         this.groupBox1.TabIndex = 87;
         this.groupBox1.TabStop = false;
         this.groupBox1.Text = "Mail Format";
         // 
         // rdHTML
         // 
         this.rdHTML.Checked = true;
         this.rdHTML.Location = new System.Drawing.Point(16, 18);
         this.rdHTML.Name = "rdHTML";
         this.rdHTML.Size = new System.Drawing.Size(136, 16);
         this.rdHTML.TabIndex = 6;
         this.rdHTML.TabStop = true;
         this.rdHTML.Text = "HTML (recommended)";
         // 
         // rdText
         // 
         this.rdText.Location = new System.Drawing.Point(200, 18);
         this.rdText.Name = "rdText";
         this.rdText.Size = new System.Drawing.Size(48, 16);
         this.rdText.TabIndex = 7;
         this.rdText.Text = "Text";
         // 
         // txtMailServer
         // 
         this.txtMailServer.Location = new System.Drawing.Point(256, 216);
         this.txtMailServer.Name = "txtMailServer";
         this.txtMailServer.Size = new System.Drawing.Size(286, 20);
         this.txtMailServer.TabIndex = 5;
         this.txtMailServer.Text = "";
         this.toolTip1.SetToolTip( this.txtMailServer, "Mail Server  e.g. mail.ourserver.com" );
         // 
         // btnAttachFile
         // 
         this.btnAttachFile.ForeColor = System.Drawing.SystemColors.ControlText;
         this.btnAttachFile.Location = new System.Drawing.Point(544, 152);
         this.btnAttachFile.Name = "btnAttachFile";
         this.btnAttachFile.Size = new System.Drawing.Size(70, 22);
         this.btnAttachFile.TabIndex = 13;
         this.btnAttachFile.Text = "Browse";
         this.btnAttachFile.Click += new System.EventHandler(this.btnAttachFile_Click);
         // 
         // txtMailAttachment
         // 
         this.txtMailAttachment.BackColor = System.Drawing.SystemColors.Window;
         this.txtMailAttachment.Location = new System.Drawing.Point(256, 152);
         this.txtMailAttachment.Name = "txtMailAttachment";
         this.txtMailAttachment.Size = new System.Drawing.Size(288, 20);
         this.txtMailAttachment.TabIndex = 3;
         this.txtMailAttachment.Text = "";
         this.toolTip1.SetToolTip( this.txtMailAttachment, "Attach files (Tip: separate file name with ;)" );
         // 
         // ddlEmailFrom
         // 
         this.ddlEmailFrom.Location = new System.Drawing.Point(376, 88);
         this.ddlEmailFrom.Name = "ddlEmailFrom";
         this.ddlEmailFrom.Size = new System.Drawing.Size(168, 21);
         this.ddlEmailFrom.TabIndex = 0;
         this.ddlEmailFrom.Leave += new System.EventHandler(this.ddlEmailFrom_Leave);
         // 
         // label21
         // 
         this.label21.Location = new System.Drawing.Point(192, 88);
         this.label21.Name = "label21";
         this.label21.Size = new System.Drawing.Size(78, 16);
         this.label21.TabIndex = 81;
         this.label21.Text = "Email From:";
         // 
         // txtEmailSubject
         // 
         this.txtEmailSubject.Location = new System.Drawing.Point(256, 184);
         this.txtEmailSubject.Name = "txtEmailSubject";
         this.txtEmailSubject.Size = new System.Drawing.Size(288, 20);
         this.txtEmailSubject.TabIndex = 4;
         this.txtEmailSubject.Text = "";
         // 
         // btnTestSend
         // 
         this.btnTestSend.Font = new System.Drawing.Font( "Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)) );
         this.btnTestSend.ForeColor = System.Drawing.Color.Black;
         this.btnTestSend.Location = new System.Drawing.Point(518, 256);
         this.btnTestSend.Name = "btnTestSend";
         this.btnTestSend.Size = new System.Drawing.Size(96, 24);
         this.btnTestSend.TabIndex = 11;
         this.btnTestSend.Text = "Send Test Email";
         this.btnTestSend.Click += new System.EventHandler(this.btnTestSend_Click);
         // 
         // btnFromMore
         // 
         this.btnFromMore.ForeColor = System.Drawing.SystemColors.ControlText;
         this.btnFromMore.Location = new System.Drawing.Point(544, 88);
         this.btnFromMore.Name = "btnFromMore";
         this.btnFromMore.Size = new System.Drawing.Size(70, 22);
         this.btnFromMore.TabIndex = 12;
         this.btnFromMore.Text = "More...";
         this.btnFromMore.Click += new System.EventHandler(this.btnFromMore_Click);
         // 
         // btnCheck
         // 
         this.btnCheck.ForeColor = System.Drawing.SystemColors.ControlText;
         this.btnCheck.Location = new System.Drawing.Point(544, 216);
         this.btnCheck.Name = "btnCheck";
         this.btnCheck.Size = new System.Drawing.Size(70, 22);
         this.btnCheck.TabIndex = 14;
         this.btnCheck.Text = "Check";
         this.btnCheck.Click += new System.EventHandler(this.btnCheck_Click);
         // 
         // grSendNotice
         // 
         this.grSendNotice.Controls.Add(this.txtOperatorEmail);
         this.grSendNotice.Controls.Add(this.lblEmailTo);
         this.grSendNotice.Controls.Add(this.txtOperatorName);
         this.grSendNotice.Controls.Add(this.lblOperatorName);
         this.grSendNotice.Location = new System.Drawing.Point(176, 328);
         this.grSendNotice.Name = "grSendNotice";
         this.grSendNotice.Size = new System.Drawing.Size(456, 48);
         this.grSendNotice.TabIndex = 93;
         this.grSendNotice.TabStop = false;
         this.grSendNotice.Text = "Send Notice Emails";
         // 
         // txtOperatorEmail
         // 
         this.txtOperatorEmail.Location = new System.Drawing.Point(296, 17);
         this.txtOperatorEmail.Name = "txtOperatorEmail";
         this.txtOperatorEmail.ReadOnly = true;
         this.txtOperatorEmail.Size = new System.Drawing.Size(149, 20);
         this.txtOperatorEmail.TabIndex = 10;
         this.txtOperatorEmail.Text = "";
         // 
         // lblEmailTo
         // 
         this.lblEmailTo.Location = new System.Drawing.Point(216, 21);
         this.lblEmailTo.Name = "lblEmailTo";
         this.lblEmailTo.Size = new System.Drawing.Size(96, 16);
         this.lblEmailTo.TabIndex = 88;
         this.lblEmailTo.Text = "Operator Email:";
         // 
         // txtOperatorName
         // 
         this.txtOperatorName.Location = new System.Drawing.Point(88, 17);
         this.txtOperatorName.Name = "txtOperatorName";
         this.txtOperatorName.ReadOnly = true;
         this.txtOperatorName.Size = new System.Drawing.Size(117, 20);
         this.txtOperatorName.TabIndex = 9;
         this.txtOperatorName.Text = "";
         // 
         // lblOperatorName
         // 
         this.lblOperatorName.Location = new System.Drawing.Point(8, 21);
         this.lblOperatorName.Name = "lblOperatorName";
         this.lblOperatorName.Size = new System.Drawing.Size(96, 16);
         this.lblOperatorName.TabIndex = 86;
         this.lblOperatorName.Text = "Operator Name:";
         // 
         // chkSendAlert
         // 
         this.chkSendAlert.Location = new System.Drawing.Point(176, 304);
         this.chkSendAlert.Name = "chkSendAlert";
         this.chkSendAlert.Size = new System.Drawing.Size(320, 24);
         this.chkSendAlert.TabIndex = 8;
         this.chkSendAlert.Text = "Send Notice Emails (1%, 50% and 100% Processed Email)";
         this.chkSendAlert.CheckedChanged += new System.EventHandler(this.chkSendAlert_CheckedChanged);
         // 
         // ddlRepliesTo
         // 
         this.ddlRepliesTo.BackColor = System.Drawing.SystemColors.Control;
         this.ddlRepliesTo.Enabled = false;
         this.ddlRepliesTo.Location = new System.Drawing.Point(376, 120);
         this.ddlRepliesTo.Name = "ddlRepliesTo";
         this.ddlRepliesTo.Size = new System.Drawing.Size(168, 21);
         this.ddlRepliesTo.TabIndex = 2;
         this.ddlRepliesTo.Visible = false;
         this.ddlRepliesTo.Leave += new System.EventHandler(this.ddlRepliesTo_Leave);
         // 
         // chkReplies
         // 
         this.chkReplies.Font = new System.Drawing.Font( "Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)) );
         this.chkReplies.Location = new System.Drawing.Point(195, 120);
         this.chkReplies.Name = "chkReplies";
         this.chkReplies.Size = new System.Drawing.Size(183, 24);
         this.chkReplies.TabIndex = 1;
         this.chkReplies.Text = "Have Replies Sent to (Optional)";
         this.chkReplies.CheckedChanged += new System.EventHandler(this.chkReplies_CheckedChanged);
         // 
         // label1
         // 
         this.label1.Location = new System.Drawing.Point(192, 152);
         this.label1.Name = "label1";
         this.label1.Size = new System.Drawing.Size(39, 16);
         this.label1.TabIndex = 103;
         this.label1.Text = "Attach:";
         // 
         // label2
         // 
         this.label2.Location = new System.Drawing.Point(192, 184);
         this.label2.Name = "label2";
         this.label2.Size = new System.Drawing.Size(56, 16);
         this.label2.TabIndex = 104;
         this.label2.Text = "Subject:";
         // 
         // label3
         // 
         this.label3.Location = new System.Drawing.Point(192, 216);
         this.label3.Name = "label3";
         this.label3.Size = new System.Drawing.Size(72, 16);
         this.label3.TabIndex = 105;
         this.label3.Text = "Mail Server:";
         // 
         // btnRepliesSentMore
         // 
         this.btnRepliesSentMore.ForeColor = System.Drawing.SystemColors.ControlText;
         this.btnRepliesSentMore.Location = new System.Drawing.Point(544, 120);
         this.btnRepliesSentMore.Name = "btnRepliesSentMore";
         this.btnRepliesSentMore.Size = new System.Drawing.Size(70, 22);
         this.btnRepliesSentMore.TabIndex = 106;
         this.btnRepliesSentMore.Text = "More...";
         this.btnRepliesSentMore.Visible = false;
         this.btnRepliesSentMore.Click += new System.EventHandler(this.btnRepliesSentMore_Click);
         // 
         // MailMergeStep3
         // 
         this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
         this.ClientSize = new System.Drawing.Size(686, 451);
         this.Controls.Add(this.btnRepliesSentMore);
         this.Controls.Add(this.label2);
         this.Controls.Add(this.label1);
         this.Controls.Add(this.chkSendAlert);
         this.Controls.Add(this.grSendNotice);
         this.Controls.Add(this.btnTestSend);
         this.Controls.Add(this.groupBox1);
         this.Controls.Add(this.btnAttachFile);
         this.Controls.Add(this.txtMailAttachment);
         this.Controls.Add(this.txtEmailSubject);
         this.Controls.Add(this.txtMailServer);
         this.Controls.Add(this.btnCheck);
         this.Controls.Add(this.label3);
         this.Controls.Add(this.ddlEmailFrom);
         this.Controls.Add(this.label21);
         this.Controls.Add(this.ddlRepliesTo);
         this.Controls.Add(this.btnFromMore);
         this.Controls.Add(this.chkReplies);
         this.Name = "MailMergeStep3";
         this.Load += new System.EventHandler(this.MailMergeStep3_Load);
         this.Enter += new System.EventHandler(this.MailMergeStep3_Enter);
         this.Controls.SetChildIndex(this.chkReplies, 0);
         this.Controls.SetChildIndex(this.btnFromMore, 0);
         this.Controls.SetChildIndex(this.ddlRepliesTo, 0);
         this.Controls.SetChildIndex(this.label21, 0);
         this.Controls.SetChildIndex(this.ddlEmailFrom, 0);
         this.Controls.SetChildIndex(this.label3, 0);
         this.Controls.SetChildIndex(this.btnCheck, 0);
         this.Controls.SetChildIndex(this.txtMailServer, 0);
         this.Controls.SetChildIndex(this.txtEmailSubject, 0);
         this.Controls.SetChildIndex(this.txtMailAttachment, 0);
         this.Controls.SetChildIndex(this.btnAttachFile, 0);
         this.Controls.SetChildIndex(this.groupBox1, 0);
         this.Controls.SetChildIndex(this.btnTestSend, 0);
         this.Controls.SetChildIndex(this.pictureBox2, 0);
         this.Controls.SetChildIndex(this.picBackGround, 0);
         this.Controls.SetChildIndex(this.picLogo, 0);
         this.Controls.SetChildIndex(this.lblTitle, 0);
         this.Controls.SetChildIndex(this.lblDesc, 0);
         this.Controls.SetChildIndex(this.grSendNotice, 0);
         this.Controls.SetChildIndex(this.chkSendAlert, 0);
         this.Controls.SetChildIndex(this.label1, 0);
         this.Controls.SetChildIndex(this.label2, 0);
         this.Controls.SetChildIndex(this.btnRepliesSentMore, 0);
         this.groupBox1.ResumeLayout(false);
         this.grSendNotice.ResumeLayout(false);
         this.ResumeLayout(false);
      }
       #endregion

#region controls and events
      /// <summary>
      /// Returning false keeps the wizard on this step. Settings are written only after every check
      /// passes, so a failed check leaves the settings file untouched.
      /// </summary>
      public override bool AboutToHide(bool GoingNext)
      {
         if (ValidateStepChecks( ) == false)
         {
            return false;
         }
         updateXML( );
         return true;
      }

      //Call update of XML from before as this needs to update when next is clicked and not when you come into this step only
      private void updateXML( )
      {
         try
         {
            // A non-empty string returned by UpdateSettingsIntoXML is treated as an error message.
            // In this first block each failed write gets its own message box, and all writes go to
            // the same file under Application.StartupPath.
            String err   = clsSettings.UpdateSettingsIntoXML( "Operator", txtOperatorName.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            if (err != "")
            {
               MessageBox.Show( err, "Error on saving xml", MessageBoxButtons.OK, MessageBoxIcon.Stop );
            }

            err = clsSettings.UpdateSettingsIntoXML( "OperatorEmail", txtOperatorEmail.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            if (err != "")
            {
               MessageBox.Show( err, "Error on saving xml", MessageBoxButtons.OK, MessageBoxIcon.Stop );
            }
            err = clsSettings.UpdateSettingsIntoXML( "SendAlert", chkSendAlert.Checked.ToString( ), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            if (err != "")
            {
               MessageBox.Show( err, "Error on saving xml", MessageBoxButtons.OK, MessageBoxIcon.Stop );
            }
         }
         catch ( Exception ex )
         {
            MessageBox.Show( "Error locating XML files in the same folder as the application. \n  Error details: " + ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
         }

         //PART2 - SRORE SETTINGS INTO XML - PERSONAL DETAILS
         try
         {
            //step 3 stuff! Failed writes are shown together below.
            String err = clsSettings.UpdateSettingsIntoXML( "MailServer", txtMailServer.Text.ToString( ), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            // Messages are appended with no separator. If both EmailFrom and EmailSubject fail,
            // their two texts appear run together in one box.
            err += clsSettings.UpdateSettingsIntoXML( "EmailFrom", ddlEmailFrom.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            err += clsSettings.UpdateSettingsIntoXML( "EmailSubject", txtEmailSubject.Text.ToString( ), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            err += clsSettings.UpdateSettingsIntoXML( "EmailAttach", txtMailAttachment.Text.ToString( ), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            // Stored as bool.ToString(), so "True" or "False"; Text format is recorded only as
            // EmailHTMLFormat being "False".
            err += clsSettings.UpdateSettingsIntoXML( "EmailHTMLFormat", rdHTML.Checked.ToString( ), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
            // RepliesTo is written only when the option is on and an address is present.
            // Unchecking the option leaves any earlier stored value in the file, and Enter loads
            // it back into the box.
            if (chkReplies.Checked)
            {
               if (ddlRepliesTo.Text != "")
               {
                  err += clsSettings.UpdateSettingsIntoXML( "RepliesTo", ddlRepliesTo.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml" );
               }
            }
            if (err != "")
            {
               MessageBox.Show( err, "Error on saving xml", MessageBoxButtons.OK, MessageBoxIcon.Stop );
            }

         }
         catch ( Exception ex )
         {
            MessageBox.Show( "Error locating XML files in the same folder as the application. \n  Error details: " + ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
         }
      }

      //validate step 3 checkings
      private bool ValidateStepChecks( )
      {
         string strBlank = string.Empty;

         // Checks run in a fixed order and stop at the first failure, focusing the offending
         // control. "Add..." on the sender button hints that no sender exists yet, and the label
         // is reset to "More..." once a sender is present.
         if ((ddlEmailFrom.Text == null) || ( ddlEmailFrom.Text == "" ))
         {
            MessageBox.Show( "Please enter email(s) for 'Email From'!", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            ddlEmailFrom.Focus( );
            btnFromMore.Text = "Add...";
            return false;
         }
         btnFromMore.Text = "More...";
         // The reply-to address is required only while the option is checked; a hidden, unchecked
         // box is never checked.
         if ((chkReplies.Checked) && ( ddlRepliesTo.Text == "" ))
         {
            MessageBox.Show( "Please select an email for 'Replies Sent to Email Address'!", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            ddlRepliesTo.Focus( );
            return false;
         }

         if (txtEmailSubject.Text.ToString( ) == "")
         {
            MessageBox.Show( "Please enter 'Email Subject'!", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            txtEmailSubject.Focus( );
            return false;
         }
         if (txtMailServer.Text == "")
         {
            MessageBox.Show( "Please enter 'Mail Server'!", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            txtMailServer.Focus( );
            return false;
         }

         // CheckMailServer shows its own error message, so this branch only moves focus and
         // selects the server text for editing.
         if (CheckMailServer( ) == false )
         {
            txtMailServer.Focus( );
            txtMailServer.SelectAll( );
            return false;
         }

         // Operator name and email are required only when notice emails are turned on.
         if ((txtOperatorName.Text == "") && (chkSendAlert.Checked))
         {
            MessageBox.Show( "Please enter an Operator name!", "Operator Name", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            txtOperatorName.Focus( );
            return false;
         }
         if ((txtOperatorEmail.Text == "") && (chkSendAlert.Checked))
         {
            MessageBox.Show( "Please enter an Operator email!", "Operator Email", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            txtOperatorEmail.Focus( );
            return false;

         }
         return true;
      }

      private void MailMergeStep3_Closing( object sender, System.ComponentModel.CancelEventArgs e )
      {
         //on exit - confirm with user they still want to cancel

         if (MessageBox.Show( "Do you want to exit CYVETO Email Merge PRO!?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning ) == DialogResult.No)
         {
            e.Cancel = true;
         }
         else
         {
            Application.Exit(  );
         }
      }

      private void btnCancel_Click( object sender, System.EventArgs e )
      {
         Application.Exit(  );
      }

      /// <summary>
      /// The chosen file is opened only to read its full path from FileStream.Name and is then
      /// closed. FilterIndex 2 preselects "All files". Picking C:\a.htm and then C:\b.pdf gives
      /// "C:\a.htm;C:\b.pdf".
      /// </summary>
      private void btnAttachFile_Click( object sender, System.EventArgs e )
      {
         OpenFileDialog openFileDialog1 = new OpenFileDialog(  );
         openFileDialog1.InitialDirectory = @"c:\";
         openFileDialog1.Filter = @"HTML files (*.htm)|*.htm|All files (*.*)|*.*";
         openFileDialog1.FilterIndex = 2;
         openFileDialog1.RestoreDirectory = true;

         if (openFileDialog1.ShowDialog( ) == DialogResult.OK)
         {
            Stream myStream;
            if ((myStream = openFileDialog1.OpenFile(  )) != null)
            {
               if (txtMailAttachment.Text.Length == 0)
               {
                  txtMailAttachment.Text = ((FileStream)myStream).Name;
               }
               else
               {
                  txtMailAttachment.Text = txtMailAttachment.Text + ";" + ((FileStream)myStream).Name;
               }
               myStream.Close(  );
            }
         }
      }

      /// <summary>
      /// Points the MailMergeSettings dialog at the sender address file, using the same
      /// backslash-prefixed name that AddNew appends to StartupPath. On OK, both lists are reloaded
      /// so the new entries appear.
      /// </summary>
      private void btnFromMore_Click( object sender, System.EventArgs e )
      {
         MailMergeSettings settings = MailMergeSettings.GetMailMergeSettings;
         settings.sXMLEmailPath = @"\CYVETOEmailMergePRO_EmailFrom.xml";
         if (settings.ShowDialog( ) == DialogResult.OK)
         {
            GetEmailAddressXMLForDDL( );
         }
      }

      private void MailMergeStep3_Load( object sender, System.EventArgs e )
      {

      }

      //on load - get emails from XML and sent to DDL's
      private void GetEmailAddressXMLForDDL( )
      {
         //capture email from xml and show in ddl
         ArrayList lists = clsSettings.ReadEmailFromXML( Application.StartupPath + "\\CYVETOEmailMergePRO_EmailFrom.xml" );
         // Setting DataSource replaces the items. Both lists are reloaded every time, whichever
         // file changed.
         ddlEmailFrom.DataSource = lists;

         ArrayList lists2 = clsSettings.ReadEmailFromXML( Application.StartupPath + "\\CYVETOEmailMergePRO_EmailRepliesSentTo.xml" );
         ddlRepliesTo.DataSource = lists2;
      }

      //test send the email with given parameter from forms setting.
      private void btnTestSend_Click( object sender, System.EventArgs e )
      {
         // The fields are validated and saved before the test dialog opens, so the settings file
         // matches the form at that point.
         if (ValidateStepChecks( ) == false )
         { return; }

         updateXML( );
         MailMergeTest test = MailMergeTest.GetMailMergeTest;
         test.ShowDialog( );
      }

      //test the mail server is valid.
      private void btnCheck_Click( object sender, System.EventArgs e )
      {
         // The empty check is needed here because CheckMailServer does not test for an empty name
         // itself; any failure message comes from CheckMailServer.
         if (txtMailServer.Text == "")
         {
            MessageBox.Show( "Please enter a 'Mail Server'!", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
            txtMailServer.Focus( );
            return;
         }
         if (CheckMailServer( ) == true)
         {
            MessageBox.Show( "The " + txtMailServer.Text + " is a valid mail server.", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Information );
         }
      }

      //runs the validation checks
      private bool CheckMailServer( )
      {
         //check chack connection with the mail server
         try
         {
            // Only a TCP connection to port 25 is tried. Success means something accepted a
            // connection there, with no SMTP exchange. The client is closed at once.
            new System.Net.Sockets.TcpClient( txtMailServer.Text, 25 ).Close( );
            return true;
         }
         catch ( Exception ex )
         {
            // Any exception, such as an unknown host or a refused or timed-out connection, is
            // reported here and becomes false.
            MessageBox.Show( "The mail server (" + txtMailServer.Text + ") is not valid. Error description: " + ex.Message + ".", "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Stop );
            return false;
         }
      }

      /// <summary>
      /// The operator boxes are editable only while notice emails are on. Enter repeats the same
      /// rule after loading the saved flag.
      /// </summary>
      private void chkSendAlert_CheckedChanged( object sender, System.EventArgs e )
      {
         if (chkSendAlert.Checked == true)
         {
            txtOperatorName.ReadOnly = false;
            txtOperatorEmail.ReadOnly = false;
         }
         else
         {
            txtOperatorName.ReadOnly = true;
            txtOperatorEmail.ReadOnly = true;
         }
      }

      /// <summary>
      /// Showing or hiding the reply-to box and its "More..." button keeps them in step with the
      /// checkbox. Hiding keeps the typed text, but updateXML skips it while unchecked.
      /// </summary>
      private void chkReplies_CheckedChanged( object sender, System.EventArgs e )
      {
         if (chkReplies.Checked == true)
         {
            ddlRepliesTo.Enabled = true;
            ddlRepliesTo.Visible = true;
            btnRepliesSentMore.Visible = true;
            ddlRepliesTo.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
         }
         else
         {
            ddlRepliesTo.Enabled = false;
            ddlRepliesTo.Visible = false;
            btnRepliesSentMore.Visible = false;
            ddlRepliesTo.BackColor = System.Drawing.SystemColors.Control;
         }
      }

      /// <summary>
      /// Same flow as btnFromMore_Click, but for the reply-to address file; both lists are reloaded
      /// on OK.
      /// </summary>
      private void btnRepliesSentMore_Click( object sender, System.EventArgs e )
      {
         MailMergeSettings settings = MailMergeSettings.GetMailMergeSettings;
         settings.sXMLEmailPath = @"\CYVETOEmailMergePRO_EmailRepliesSentTo.xml";
         if (settings.ShowDialog( ) == DialogResult.OK)
         {
            GetEmailAddressXMLForDDL( );
         }
      }

      private void ddlRepliesTo_Leave( object sender, System.EventArgs e )
      {
         // This runs every time focus leaves the box, so whatever is typed is saved into that
         // address file. A repeat (ignoring case) is only rewritten, not added again; an empty box
         // saves nothing.
         if (ddlRepliesTo.Text != "")
            AddNew( "Emails", ddlRepliesTo.Text, @"\CYVETOEmailMergePRO_EmailRepliesSentTo.xml" );
      }

      private void ddlEmailFrom_Leave( object sender, System.EventArgs e )
      {
         // This saves the typed sender into the address file when focus leaves, so it appears in
         // the list next time. An empty box saves nothing.
         if (ddlEmailFrom.Text != "")
            AddNew( "Emails", ddlEmailFrom.Text, @"\CYVETOEmailMergePRO_EmailFrom.xml" );
      }

      private bool AddNew( string AttributePath, string strValue, string strXMLEmailPath )
      {
         bool AddStatus = false;

         System.Xml.XmlTextReader reader = new System.Xml.XmlTextReader( System.Windows.Forms.Application.StartupPath + strXMLEmailPath );
         reader.WhitespaceHandling = System.Xml.WhitespaceHandling.None;
         // With no resolver, external DTDs or entities named in the file are not fetched while
         // loading.
         reader.XmlResolver = null;

         System.Xml.XmlDocument doc = new System.Xml.XmlDocument(  );
         doc.Load( reader );
         reader.Close(  );
         string[] strSplit = strValue.Split( "/".ToCharArray(  ) );
         // This expects the addresses' parent element to follow the first node, as when an XML
         // declaration comes first.
         System.Xml.XmlNode temp = doc.FirstChild.NextSibling;

         for (int i = 0; i <= strSplit.Length - 1; i++)
         {
            //loop and find the last child
            System.Xml.XmlNode parent = temp;
            // The search descends into the node matched or created at the previous level.
            temp = temp.FirstChild;
            while (( temp != null ) && temp.InnerText.ToLower(  ) != strSplit[ i ].ToLower(  ))
            {
               temp = temp.NextSibling;
            }

            if (temp == null)
            {
               System.Xml.XmlElement Primary = doc.CreateElement( AttributePath );
               parent.AppendChild( Primary );
               // LastChild is the element just appended, so the next level searches inside it.
               temp = parent.LastChild;
               AddStatus = true;
            }
            else
            {
               // AddStatus reflects only the last level, so the return value says whether the
               // final node was newly created.
               AddStatus = false;
            }
         }
         // The full value is written, not just the last '/' part, so a value without '/' is stored
         // exactly as typed.
         temp.InnerText = strValue;
         doc.Save( System.Windows.Forms.Application.StartupPath + strXMLEmailPath );
         return AddStatus;
      }

      /// <summary>
      /// Runs each time the step is entered, so the form is refilled from the stored settings
      /// whenever the wizard returns here.
      /// </summary>
      private void MailMergeStep3_Enter( object sender, System.EventArgs e )
      {
         //read emails from xml
         try
         {
            GetEmailAddressXMLForDDL( );

            // The lists are bound before Text is set, so the stored values replace whatever
            // selection binding the DataSource produced.
            txtMailServer.Text = clsSettings.GetHashValue( "MailServer" );
            txtEmailSubject.Text = clsSettings.GetHashValue( "EmailSubject" );
            ddlEmailFrom.Text = clsSettings.GetHashValue( "EmailFrom" );
            ddlRepliesTo.Text = clsSettings.GetHashValue( "RepliesTo" );
            if ((ddlEmailFrom.Text == null) || ( ddlEmailFrom.Text == "" ))
            {
               btnFromMore.Text = "Add...";
            }
            else
            {
               btnFromMore.Text = "More...";
            }
            txtOperatorName.Text = clsSettings.GetHashValue( "Operator" );
            txtOperatorEmail.Text = clsSettings.GetHashValue( "OperatorEmail" );
            bool isAlert;
            // A missing SendAlert value counts as false. Otherwise Convert.ToBoolean parses the
            // "True"/"False" written by updateXML; any other text throws, and the catch below
            // leaves the remaining fields as they were.
            if (clsSettings.GetHashValue( "SendAlert" ) == "")
            {
               isAlert = false;
            }
            else
            {
               isAlert = Convert.ToBoolean( clsSettings.GetHashValue( "SendAlert" ) );
            }
            chkSendAlert.Checked = isAlert;

            // Set here explicitly because CheckedChanged fires only when the value actually
            // changes, so an unchanged flag would not update ReadOnly.
            if (chkSendAlert.Checked == true)
            {
               txtOperatorName.ReadOnly = false;
               txtOperatorEmail.ReadOnly = false;
            }
            else
            {
               txtOperatorName.ReadOnly = true;
               txtOperatorEmail.ReadOnly = true;
            }
         }
         catch ( Exception ex )
         {
            MessageBox.Show( "Error locating XML files in the same folder as the application. \n  Error details: " + ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Warning );
         }

         this.Refresh(  );
      }
#endregion controls and events
   }
}
