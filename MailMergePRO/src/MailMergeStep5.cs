/*
 * Shows a read-only summary of the wizard's saved settings (database, sender, newsletter file,
 * mail format, attachments and subject) with a count of recipients, and warns when the subject
 * contains "test". The Enter and VisibleChanged handlers both call loadData. Enter also sets
 * boolFormLoaded so that a VisibleChanged seen while the flag is set skips a second load and
 * clears the flag. The count comes from clsSettings.countRecords when a table was selected;
 * otherwise the stored SQL is run through a SQL Server or OLE DB adapter and its rows are counted.
 * AboutToHide hands that count to the host form under "TotalCount".
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;
using System.Data .SqlClient  ;
using System.Data.OleDb ;


namespace MailMergePRO 
{
	/// <summary>
	/// Summary description for MailMergeStep5.
	/// </summary>
	public class MailMergeStep5 : BaseWizardForm 
	{
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label label19;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.Label label22;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label lblDatabase;
		private System.Windows.Forms.Label lblCount;
		private System.Windows.Forms.Label lblFrom;
		private System.Windows.Forms.Label lblNewsletter;
		private System.Windows.Forms.Label lblFormat;
		private System.Windows.Forms.Label lblAttach;
		private System.Windows.Forms.Label lblSubject;
		private System.Windows.Forms.Label lblWarning;
		private System.Windows.Forms.Button btnMerge;
		/// <summary>
		/// The merge form opened by btnMerge_Click, kept between clicks so the same instance is
		/// shown again.
		/// </summary>
		private MailMergeMerge frm;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		/// <summary>
		/// Set by the Enter handler after it has loaded data; VisibleChanged reads it once to avoid
		/// loading the same data twice, then resets it.
		/// </summary>
		private bool boolFormLoaded=false;
		public MailMergeStep5()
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
			this.label12 = new System.Windows.Forms.Label();
			this.label19 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.label22 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.lblDatabase = new System.Windows.Forms.Label();
			this.lblCount = new System.Windows.Forms.Label();
			this.lblFrom = new System.Windows.Forms.Label();
			this.lblNewsletter = new System.Windows.Forms.Label();
			this.lblFormat = new System.Windows.Forms.Label();
			this.lblAttach = new System.Windows.Forms.Label();
			this.lblSubject = new System.Windows.Forms.Label();
			this.lblWarning = new System.Windows.Forms.Label();
			this.btnMerge = new System.Windows.Forms.Button();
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
			this.lblTitle.Text = "Send Newsletter";
			// 
			// picLogo
			// 
			this.picLogo.Location = new System.Drawing.Point(614, 8);
			this.picLogo.Name = "picLogo";
			// 
			// lblDesc
			// 
			this.lblDesc.Name = "lblDesc";
			this.lblDesc.Text = "Confirm your selection to send bulk emails.";
			// 
			// label12
			// 
			this.label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label12.Location = new System.Drawing.Point(174, 284);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(88, 28);
			this.label12.TabIndex = 93;
			this.label12.Text = "Attach:";
			// 
			// label19
			// 
			this.label19.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label19.Location = new System.Drawing.Point(174, 258);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(80, 24);
			this.label19.TabIndex = 91;
			this.label19.Text = "Mail Format:";
			// 
			// label21
			// 
			this.label21.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label21.Location = new System.Drawing.Point(174, 192);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(78, 16);
			this.label21.TabIndex = 89;
			this.label21.Text = "Email From:";
			// 
			// label22
			// 
			this.label22.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label22.Location = new System.Drawing.Point(174, 328);
			this.label22.Name = "label22";
			this.label22.Size = new System.Drawing.Size(86, 16);
			this.label22.TabIndex = 92;
			this.label22.Text = "Subject:";
			// 
			// label5
			// 
			this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label5.Location = new System.Drawing.Point(174, 223);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(88, 16);
			this.label5.TabIndex = 88;
			this.label5.Text = "Newsletter file:";
			// 
			// label4
			// 
			this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label4.Location = new System.Drawing.Point(174, 156);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(104, 16);
			this.label4.TabIndex = 87;
			this.label4.Text = "No. of Recipients:";
			// 
			// label2
			// 
			this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.Location = new System.Drawing.Point(174, 88);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(96, 16);
			this.label2.TabIndex = 86;
			this.label2.Text = "Database:";
			// 
			// lblDatabase
			// 
			this.lblDatabase.Location = new System.Drawing.Point(272, 88);
			this.lblDatabase.Name = "lblDatabase";
			this.lblDatabase.Size = new System.Drawing.Size(392, 56);
			this.lblDatabase.TabIndex = 101;
			// 
			// lblCount
			// 
			this.lblCount.Location = new System.Drawing.Point(272, 156);
			this.lblCount.Name = "lblCount";
			this.lblCount.Size = new System.Drawing.Size(376, 24);
			this.lblCount.TabIndex = 102;
			// 
			// lblFrom
			// 
			this.lblFrom.Location = new System.Drawing.Point(272, 192);
			this.lblFrom.Name = "lblFrom";
			this.lblFrom.Size = new System.Drawing.Size(392, 24);
			this.lblFrom.TabIndex = 103;
			// 
			// lblNewsletter
			// 
			this.lblNewsletter.Location = new System.Drawing.Point(272, 223);
			this.lblNewsletter.Name = "lblNewsletter";
			this.lblNewsletter.Size = new System.Drawing.Size(408, 28);
			this.lblNewsletter.TabIndex = 104;
			// 
			// lblFormat
			// 
			this.lblFormat.Location = new System.Drawing.Point(272, 258);
			this.lblFormat.Name = "lblFormat";
			this.lblFormat.Size = new System.Drawing.Size(392, 24);
			this.lblFormat.TabIndex = 105;
			// 
			// lblAttach
			// 
			this.lblAttach.Location = new System.Drawing.Point(272, 284);
			this.lblAttach.Name = "lblAttach";
			this.lblAttach.Size = new System.Drawing.Size(408, 36);
			this.lblAttach.TabIndex = 106;
			// 
			// lblSubject
			// 
			this.lblSubject.Location = new System.Drawing.Point(272, 328);
			this.lblSubject.Name = "lblSubject";
			this.lblSubject.Size = new System.Drawing.Size(392, 16);
			this.lblSubject.TabIndex = 107;
			// 
			// lblWarning
			// 
			this.lblWarning.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(204)));
			this.lblWarning.Location = new System.Drawing.Point(272, 347);
			this.lblWarning.Name = "lblWarning";
			this.lblWarning.Size = new System.Drawing.Size(392, 16);
			this.lblWarning.TabIndex = 108;
			this.lblWarning.Text = "You still have the word \'test\' in the subject field.";
			this.lblWarning.Visible = false;
			this.lblWarning.Paint += new System.Windows.Forms.PaintEventHandler(this.lblWarning_Paint);
			// 
			// btnMerge
			// 
			this.btnMerge.Location = new System.Drawing.Point(497, 365);
			this.btnMerge.Name = "btnMerge";
			this.btnMerge.Size = new System.Drawing.Size(168, 24);
			this.btnMerge.TabIndex = 109;
			this.btnMerge.Text = "Edit and Merge Newsletter";
			this.btnMerge.Click += new System.EventHandler(this.btnMerge_Click);
			// 
			// MailMergeStep5
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(686, 451);
			this.Controls.Add(this.btnMerge);
			this.Controls.Add(this.lblWarning);
			this.Controls.Add(this.lblSubject);
			this.Controls.Add(this.lblAttach);
			this.Controls.Add(this.lblFormat);
			this.Controls.Add(this.lblNewsletter);
			this.Controls.Add(this.lblFrom);
			this.Controls.Add(this.lblCount);
			this.Controls.Add(this.lblDatabase);
			this.Controls.Add(this.label12);
			this.Controls.Add(this.label19);
			this.Controls.Add(this.label21);
			this.Controls.Add(this.label22);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label2);
			this.Name = "MailMergeStep5";
			this.Load += new System.EventHandler(this.MailMergeStep5_Load);
			this.VisibleChanged += new System.EventHandler(this.MailMergeStep5_VisibleChanged);
			this.Enter += new System.EventHandler(this.MailMergeStep5_Enter);
			this.Controls.SetChildIndex(this.label2, 0);
			this.Controls.SetChildIndex(this.label4, 0);
			this.Controls.SetChildIndex(this.label5, 0);
			this.Controls.SetChildIndex(this.label22, 0);
			this.Controls.SetChildIndex(this.label21, 0);
			this.Controls.SetChildIndex(this.label19, 0);
			this.Controls.SetChildIndex(this.label12, 0);
			this.Controls.SetChildIndex(this.lblDatabase, 0);
			this.Controls.SetChildIndex(this.lblCount, 0);
			this.Controls.SetChildIndex(this.lblFrom, 0);
			this.Controls.SetChildIndex(this.lblNewsletter, 0);
			this.Controls.SetChildIndex(this.lblFormat, 0);
			this.Controls.SetChildIndex(this.lblAttach, 0);
			this.Controls.SetChildIndex(this.lblSubject, 0);
			this.Controls.SetChildIndex(this.lblWarning, 0);
			this.Controls.SetChildIndex(this.pictureBox2, 0);
			this.Controls.SetChildIndex(this.picBackGround, 0);
			this.Controls.SetChildIndex(this.picLogo, 0);
			this.Controls.SetChildIndex(this.lblTitle, 0);
			this.Controls.SetChildIndex(this.lblDesc, 0);
			this.Controls.SetChildIndex(this.btnMerge, 0);
			this.ResumeLayout(false);
		}
		#endregion

		#region override
		/// <summary>
		/// Stores the displayed count as an int in the host form, which must be a WizardHostForm.
		/// An empty label stores nothing. Text that is not a whole number makes int.Parse throw.
		/// </summary>
		public override bool AboutToHide(bool GoingNext)
		{
			//will store the total count of the email addresses in hash table under the Key "TotalCount"
			if(this.lblCount.Text !="")
			{
				((WizardHostForm)(this.MdiParent)).StoreData("TotalCount",int.Parse(this.lblCount.Text));
			}

			// Hiding is never refused, whatever the direction.
			return true;
		}

		#endregion

		/// <summary>
		/// No cancels the close and leaves the wizard open; Yes ends the whole application, not
		/// just this form.
		/// </summary>
		private void MailMergeStep5_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(MessageBox.Show("Do you want to exit CYVETO Email Merge PRO!?","CYVETO Email Merge PRO!",MessageBoxButtons.YesNo,MessageBoxIcon.Warning)==DialogResult.No)
			{
				e.Cancel=true;
				return; 
			}
			Application.Exit();
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			Application.Exit();
		}


		private void MailMergeStep5_Load(object sender, System.EventArgs e)
		{
		}

		private void loadData()
		{
			try
			{
				this.lblDatabase.Text = clsSettings.GetHashValue("EmailDatabase");
				this.lblFrom.Text = clsSettings.GetHashValue("EmailFrom");
				this.lblNewsletter.Text = clsSettings.GetHashValue("Newsletter");
				// Appends the size when it is not "0", e.g. "news.htm ( File size : 2048 bytes )".
				if (clsMailMergeFunctions.slongFileSize != "0")
				{
					this.lblNewsletter.Text = this.lblNewsletter.Text + " ( File size : " + clsMailMergeFunctions.slongFileSize + " bytes )";
				}
				// "true" in any casing selects HTML; every other value, including an empty one,
				// shows TEXT.
				if(clsSettings.GetHashValue("EmailHTMLFormat").ToLower()=="true")
				{
					this.lblFormat.Text = "HTML";
				}
				else
				{
					this.lblFormat.Text = "TEXT";
				}

				this.lblAttach.Text = clsSettings.GetHashValue("EmailAttach");
				this.lblSubject.Text = clsSettings.GetHashValue("EmailSubject");
				// Case-insensitive substring test, so a subject such as "Latest news" also shows
				// the warning, since it contains "test".
				if (this.lblSubject.Text.ToLower().IndexOf("test" , 0) != -1)
				{
					lblWarning.Visible = true;
				}
				else
				{
					lblWarning.Visible = false;
				}
				// Runs last, so the labels above are already filled if counting throws into the
				// catch below.
				countRecords();
			}
			catch(Exception ex)
			{
				// Errors from the JET engine, and SQL Server's "Invalid object name", are treated as a
				// missing table or query. Every other error is reported as missing XML settings files.
				if (ex.Source == "Microsoft JET Database Engine"  || ex.Message.IndexOf("Invalid object name") > -1)
				{
					MessageBox.Show("Error finding the input table or query. Please select it again in previous form.  \n  Error details: "+ ex.Message + ex.Source,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Warning);
				}
				else
				{
					MessageBox.Show("Error locating XML files in the same folder as the application. \n  Error details: "+ ex.Message + ex.Source ,"CYVETO Email Merge PRO!",MessageBoxButtons.OK,MessageBoxIcon.Warning);
				}

			}
		}
		private void countRecords()
		{
			// Any value other than "false" in some casing uses the selected table. "false" means a
			// custom statement stored under "SQL" is counted instead.
			if(clsSettings.GetHashValue("SelectTable").ToLower()!="false")
			{
				this.lblCount.Text = clsSettings.countRecords();
			}
			else
			{
				if(clsMailMergeFunctions.blSQLDB)
				{
					GetCountSQL();		//if the data source is SQL database, using SQL connection to count the records
				}
				else
				{
					GetCountOLEDB();		//if the data source is Access database, using OLEDB connection to count the records
				}

			}
		}

		/// <summary>
		/// count the records of user customised SQL statement
		/// data source is SQL server
		/// </summary>
		private void GetCountSQL()
		{
			//get SQL statement text from Hash
			string strSQL = clsSettings.GetHashValue("SQL");

			//remove the "Provider=SQLOLEDB.1;" from the connectino string
			string strCon = clsSettings.GetHashValue("EmailDatabase").Replace("Provider=SQLOLEDB.1;","");

			//instance sqlconnection and dataadapter
			SqlConnection conn = new SqlConnection(strCon);
			SqlDataAdapter sqlda = new SqlDataAdapter(strSQL,conn);
			try
			{
				DataSet firstDataSet = new DataSet();
				sqlda.Fill(firstDataSet);
				// The count is the number of rows the whole query returns in its first result
				// table. Every row is fetched to get it. The adapter opens and closes the
				// connection itself.
				this.lblCount.Text = firstDataSet.Tables[0].Rows.Count.ToString();
			}
			catch(SqlException ex)
			{
				// On error lblCount keeps its previous text, which AboutToHide will then store.
				// Errors other than SqlException go to loadData's handler.
				MessageBox.Show("There is an error in your SQL statement. Please go back to previous page and check out the SQL. System error message:" + ex.Message);
			}
		}

		//count the records of customised SQL in Access database
		private void GetCountOLEDB()
		{
			//get SQL statement text from Hash
			string strSQL = clsSettings.GetHashValue("SQL") ;

			//get connection string
			string strCon = clsSettings.GetHashValue("EmailDatabase");
			//instance oledbconnection and dataadapter
			OleDbConnection conn = new OleDbConnection(strCon);
			OleDbDataAdapter oleDA = new OleDbDataAdapter(strSQL,conn);
			try
			{
				DataSet firstDataSet = new DataSet();
				oleDA.Fill(firstDataSet);
				// Counts the OLE DB query's rows the same way as GetCountSQL.
				this.lblCount.Text = firstDataSet.Tables[0].Rows.Count.ToString();
			}
			catch(SqlException ex)
			{
				MessageBox.Show("There is an error in your SQL statement. Please go back to previous page and check out the SQL. System error message:" + ex.Message);
			}

		}

		private void MailMergeStep5_VisibleChanged(object sender, System.EventArgs e)
		{
			// Loads only when the Enter handler has not just done so. The flag is cleared either
			// way, so the next change in visibility loads again.
			if(!boolFormLoaded)
			{
				loadData();
			}
			boolFormLoaded=false;
		}

		private void lblWarning_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// Draws a one-pixel dark gray border just inside the label. Width-1 and Height-1 keep
			// the right and bottom lines visible, e.g. a 392x16 label gets lines at x=391 and
			// y=15.
			SolidBrush b = new SolidBrush(System.Drawing.Color.DarkGray);
			Pen p = new Pen(b,1);
			e.Graphics.DrawLine(p,0,0,lblWarning.Size.Width-1,0);
			e.Graphics.DrawLine(p,0,0,0,lblWarning.Size.Height-1);			
			e.Graphics.DrawLine(p,lblWarning.Size.Width-1,0,lblWarning.Size.Width-1,lblWarning.Size.Height-1);				
			e.Graphics.DrawLine(p,0,lblWarning.Size.Height-1,lblWarning.Size.Width-1,lblWarning.Size.Height-1);				
			p.Dispose();
			b.Dispose();
		}

		private void btnMerge_Click(object sender, System.EventArgs e)
		{

			try
			{	
				// One merge form is created and then reused, so later clicks only show it again. Closing
				// it disposes it, and the next click makes a new one.
				if(frm==null || frm.IsDisposed)
				{
					frm = new MailMergeMerge();	
				}
				frm.Show();
			
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message );
			}
		}

		private void MailMergeStep5_Enter(object sender, System.EventArgs e)
		{
			// With a custom SQL statement ("false") the merge button is hidden; otherwise it is
			// shown.
			if(clsSettings.GetHashValue("SelectTable").ToLower()=="false")
			{
				this.btnMerge.Visible=false;
			}
			else
			{
				this.btnMerge.Visible=true;
			}
			loadData();
			// Set after loading so that the VisibleChanged handler skips its own load once.
			boolFormLoaded=true;

		}
	}
}
