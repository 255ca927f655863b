/*
 * A Windows Forms dialog where the user composes a mail-merge header, body and footer and drags
 * column names from a chosen database table into the text as «Column» placeholders. The
 * constructor fills the table list through OLE DB or SqlClient, as clsMailMergeFunctions.blSQLDB
 * selects. It then loads the newsletter body from the path in settings and restores the last
 * header, body, footer and checkbox states from static fields of clsMailMergeFunctions. Picking a
 * table refills the field list, and a mouse-down on a field starts a drag that the three text
 * boxes accept. OK writes the texts back to those static fields and hides the form only when
 * clsSettings.checkFieldsAgainstDB returns "0" or "1". Preview writes the combined text to a temp
 * .htm file and opens it in iexplore.
 */
using System;

namespace MailMergePRO
{
	/// <summary>
	/// Summary description for MailMergeMerge.
	/// </summary>
	public class MailMergeMerge : System.Windows.Forms.Form
	{
		protected System.Windows.Forms.PictureBox picBackGround;
		protected System.Windows.Forms.Label lblTitle;
		private System.Windows.Forms.Label lbldata;
		protected System.Windows.Forms.Label lblDesc;
		protected System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.ComboBox cboTable;
		private System.Windows.Forms.Label lblTable;
		/// <summary>
		/// A ListBox, not a ComboBox: it holds the column names of the selected table and is the
		/// drag source for every text box.
		/// </summary>
		private System.Windows.Forms.ListBox cboEmailField;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tbHeader;
		private System.Windows.Forms.TabPage tbBody;
		private System.Windows.Forms.TabPage tbFooter;
		private System.Windows.Forms.TextBox txtHeader;
		private System.Windows.Forms.TextBox txtBody;
		private System.Windows.Forms.TextBox txtFooter;
		private System.Windows.Forms.CheckBox chkHeader;
		private System.Windows.Forms.CheckBox chkBody;
		private System.Windows.Forms.CheckBox chkFooter;
		private System.Windows.Forms.TextBox txtNote;
		private System.Windows.Forms.Label lblBodyPath;
		protected System.Windows.Forms.Button btnPreview;
		/// <summary>
		/// Path of the latest preview file, rebuilt on each btnPreview_Click.
		/// </summary>
		private string strTempFileName;
		protected System.Windows.Forms.Button btnCheck;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		public MailMergeMerge()
		{

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			
			string s_m = clsSettings.GetHashValue("EmailDatabase");
			
			// The same flag picks the field query in cboTable_SelectedIndexChanged, so table and
			// field lists always come through the same provider.
			if(clsMailMergeFunctions.blSQLDB == false)
			{
				getTableListOledb();
			}
			else
			{
				getTableListSQL();
			}
			
			// default body path for the newsletter
			string sPath = clsSettings.GetHashValue("Newsletter");
			
			// The path is shown in parentheses. GetBody takes off the first and last character again
			// before opening it, so the label text and GetBody must change together.
			lblBodyPath.Text = "(" + sPath + ")";			

			// chkBody starts checked, so the newsletter file is normally read here before the
			// saved texts are applied below.
			if(chkBody.Checked == true)
			{
				txtBody.Text = GetBody(lblBodyPath.Text);
			}
			else
			{				
				txtBody.Text = "";
			}
			
			// get last used header, body and footer
			string sh = clsMailMergeFunctions.sMessageHeader;
			string sb = clsMailMergeFunctions.sMessageBody;
			string sf = clsMailMergeFunctions.sMessageFooter;

			if(sh == "" || sh == null)
			{
				sh = "";
			}
			else
			{
				txtHeader.Text = sh;
			}
			
			if(sb == "" || sb == null)
			{
				sb = "";				
			}
			else
			{
				txtBody.Text = sb;
			}

			if(sf == "" || sf == null)
			{
				sf = "";				
			}
			else
			{
				txtFooter.Text = sf;				
			}

			// Only header and footer checkboxes are restored; chkBody keeps its checked designer
			// default.
			chkHeader.Checked = clsMailMergeFunctions.bHeader;
			
			chkFooter.Checked = clsMailMergeFunctions.bFooter;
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MailMergeMerge));
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblTitle = new System.Windows.Forms.Label();
			this.cboEmailField = new System.Windows.Forms.ListBox();
			this.lbldata = new System.Windows.Forms.Label();
			this.lblDesc = new System.Windows.Forms.Label();
			this.btnOK = new System.Windows.Forms.Button();
			this.cboTable = new System.Windows.Forms.ComboBox();
			this.lblTable = new System.Windows.Forms.Label();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tbBody = new System.Windows.Forms.TabPage();
			this.txtBody = new System.Windows.Forms.TextBox();
			this.tbHeader = new System.Windows.Forms.TabPage();
			this.txtHeader = new System.Windows.Forms.TextBox();
			this.tbFooter = new System.Windows.Forms.TabPage();
			this.txtFooter = new System.Windows.Forms.TextBox();
			this.chkHeader = new System.Windows.Forms.CheckBox();
			this.chkBody = new System.Windows.Forms.CheckBox();
			this.chkFooter = new System.Windows.Forms.CheckBox();
			this.txtNote = new System.Windows.Forms.TextBox();
			this.lblBodyPath = new System.Windows.Forms.Label();
			this.btnPreview = new System.Windows.Forms.Button();
			this.btnCheck = new System.Windows.Forms.Button();
			this.tabControl1.SuspendLayout();
			this.tbBody.SuspendLayout();
			this.tbHeader.SuspendLayout();
			this.tbFooter.SuspendLayout();
			this.SuspendLayout();
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(-56, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(928, 64);
			this.picBackGround.TabIndex = 79;
			this.picBackGround.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(8, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(368, 24);
			this.lblTitle.TabIndex = 80;
			this.lblTitle.Text = "Merge Header, Body and Footer";
			// 
			// cboEmailField
			// 
			this.cboEmailField.Location = new System.Drawing.Point(584, 186);
			this.cboEmailField.Name = "cboEmailField";
			this.cboEmailField.Size = new System.Drawing.Size(128, 329);
			this.cboEmailField.TabIndex = 83;
			this.cboEmailField.MouseDown += new System.Windows.Forms.MouseEventHandler(this.cboEmailField_MouseDown);
			// 
			// lbldata
			// 
			this.lbldata.Location = new System.Drawing.Point(584, 160);
			this.lbldata.Name = "lbldata";
			this.lbldata.Size = new System.Drawing.Size(100, 16);
			this.lbldata.TabIndex = 84;
			this.lbldata.Text = "Field List:";
			// 
			// lblDesc
			// 
			this.lblDesc.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblDesc.Location = new System.Drawing.Point(80, 40);
			this.lblDesc.Name = "lblDesc";
			this.lblDesc.Size = new System.Drawing.Size(456, 16);
			this.lblDesc.TabIndex = 85;
			this.lblDesc.Text = "1. Make text  2. Put your mouse cursor in the textbox  3. Drag and drop field int" +
				"o the text where required.";
			// 
			// btnOK
			// 
			this.btnOK.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(638, 528);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 86;
			this.btnOK.Text = "&OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// cboTable
			// 
			this.cboTable.Location = new System.Drawing.Point(584, 112);
			this.cboTable.Name = "cboTable";
			this.cboTable.Size = new System.Drawing.Size(121, 21);
			this.cboTable.TabIndex = 87;
			this.cboTable.SelectedIndexChanged += new System.EventHandler(this.cboTable_SelectedIndexChanged);
			// 
			// lblTable
			// 
			this.lblTable.Location = new System.Drawing.Point(584, 88);
			this.lblTable.Name = "lblTable";
			this.lblTable.Size = new System.Drawing.Size(100, 16);
			this.lblTable.TabIndex = 88;
			this.lblTable.Text = "Table List:";
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.Add(this.tbBody);
			this.tabControl1.Controls.Add(this.tbHeader);
			this.tabControl1.Controls.Add(this.tbFooter);
			this.tabControl1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.tabControl1.Location = new System.Drawing.Point(16, 160);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(552, 360);
			this.tabControl1.TabIndex = 89;
			// 
			// tbBody
			// 
			this.tbBody.Controls.Add(this.txtBody);
			this.tbBody.Location = new System.Drawing.Point(4, 22);
			this.tbBody.Name = "tbBody";
			this.tbBody.Size = new System.Drawing.Size(544, 334);
			this.tbBody.TabIndex = 1;
			this.tbBody.Text = "Body";
			// 
			// txtBody
			// 
			this.txtBody.AllowDrop = true;
			this.txtBody.Location = new System.Drawing.Point(8, 7);
			this.txtBody.Multiline = true;
			this.txtBody.Name = "txtBody";
			this.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.txtBody.Size = new System.Drawing.Size(528, 320);
			this.txtBody.TabIndex = 82;
			this.txtBody.Text = "";
			this.txtBody.DragDrop += new System.Windows.Forms.DragEventHandler(this.txtBody_DragDrop);
			this.txtBody.DragEnter += new System.Windows.Forms.DragEventHandler(this.txtBody_DragEnter);
			// 
			// tbHeader
			// 
			this.tbHeader.Controls.Add(this.txtHeader);
			this.tbHeader.Location = new System.Drawing.Point(4, 22);
			this.tbHeader.Name = "tbHeader";
			this.tbHeader.Size = new System.Drawing.Size(544, 334);
			this.tbHeader.TabIndex = 0;
			this.tbHeader.Text = "Header";
			// 
			// txtHeader
			// 
			this.txtHeader.AllowDrop = true;
			this.txtHeader.Location = new System.Drawing.Point(8, 8);
			this.txtHeader.Multiline = true;
			this.txtHeader.Name = "txtHeader";
			this.txtHeader.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.txtHeader.Size = new System.Drawing.Size(528, 320);
			this.txtHeader.TabIndex = 81;
			this.txtHeader.Text = "";
			this.txtHeader.DragDrop += new System.Windows.Forms.DragEventHandler(this.txtHeader_DragDrop);
			this.txtHeader.DragEnter += new System.Windows.Forms.DragEventHandler(this.txtHeader_DragEnter);
			// 
			// tbFooter
			// 
			this.tbFooter.Controls.Add(this.txtFooter);
			this.tbFooter.Location = new System.Drawing.Point(4, 22);
			this.tbFooter.Name = "tbFooter";
			this.tbFooter.Size = new System.Drawing.Size(544, 334);
			this.tbFooter.TabIndex = 2;
			this.tbFooter.Text = "Footer";
			// 
			// txtFooter
			// 
			this.txtFooter.AllowDrop = true;
			this.txtFooter.Location = new System.Drawing.Point(8, 7);
			this.txtFooter.Multiline = true;
			this.txtFooter.Name = "txtFooter";
			this.txtFooter.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.txtFooter.Size = new System.Drawing.Size(528, 320);
			this.txtFooter.TabIndex = 83;
			this.txtFooter.Text = "";
			this.txtFooter.DragDrop += new System.Windows.Forms.DragEventHandler(this.txtFooter_DragDrop);
			this.txtFooter.DragEnter += new System.Windows.Forms.DragEventHandler(this.txtFooter_DragEnter);
			// 
			// chkHeader
			// 
			this.chkHeader.Checked = true;
			this.chkHeader.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkHeader.Location = new System.Drawing.Point(16, 88);
			this.chkHeader.Name = "chkHeader";
			this.chkHeader.TabIndex = 90;
			this.chkHeader.Text = "Use Header";
			// 
			// chkBody
			// 
			this.chkBody.Checked = true;
			this.chkBody.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkBody.Location = new System.Drawing.Point(16, 64);
			this.chkBody.Name = "chkBody";
			this.chkBody.Size = new System.Drawing.Size(152, 24);
			this.chkBody.TabIndex = 91;
			this.chkBody.Text = "Use selected file as Body";
			this.chkBody.CheckedChanged += new System.EventHandler(this.chkBody_CheckedChanged);
			// 
			// chkFooter
			// 
			this.chkFooter.Checked = true;
			this.chkFooter.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkFooter.Location = new System.Drawing.Point(16, 112);
			this.chkFooter.Name = "chkFooter";
			this.chkFooter.TabIndex = 92;
			this.chkFooter.Text = "Use Footer";
			// 
			// txtNote
			// 
			this.txtNote.BackColor = System.Drawing.SystemColors.Control;
			this.txtNote.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtNote.Location = new System.Drawing.Point(16, 136);
			this.txtNote.Name = "txtNote";
			this.txtNote.ReadOnly = true;
			this.txtNote.Size = new System.Drawing.Size(488, 13);
			this.txtNote.TabIndex = 93;
			this.txtNote.Text = "Note: Use «» for database table column. e.g. «FirstName»";
			// 
			// lblBodyPath
			// 
			this.lblBodyPath.Location = new System.Drawing.Point(168, 70);
			this.lblBodyPath.Name = "lblBodyPath";
			this.lblBodyPath.Size = new System.Drawing.Size(376, 40);
			this.lblBodyPath.TabIndex = 94;
			// 
			// btnPreview
			// 
			this.btnPreview.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.btnPreview.DialogResult = System.Windows.Forms.DialogResult.None;
			this.btnPreview.Location = new System.Drawing.Point(480, 528);
			this.btnPreview.Name = "btnPreview";
			this.btnPreview.TabIndex = 95;
			this.btnPreview.Text = "&Preview";
			this.btnPreview.Click += new System.EventHandler(this.btnPreview_Click);
			// 
			// btnCheck
			// 
			this.btnCheck.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.btnCheck.DialogResult = System.Windows.Forms.DialogResult.None;
			this.btnCheck.Location = new System.Drawing.Point(384, 528);
			this.btnCheck.Name = "btnCheck";
			this.btnCheck.Size = new System.Drawing.Size(80, 23);
			this.btnCheck.TabIndex = 96;
			this.btnCheck.Text = "&Check Fields";
			this.btnCheck.Click += new System.EventHandler(this.btnCheck_Click);
			// 
			// MailMergeMerge
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(752, 565);
			this.Controls.Add(this.btnCheck);
			this.Controls.Add(this.btnPreview);
			this.Controls.Add(this.lblBodyPath);
			this.Controls.Add(this.txtNote);
			this.Controls.Add(this.chkFooter);
			this.Controls.Add(this.chkBody);
			this.Controls.Add(this.chkHeader);
			this.Controls.Add(this.tabControl1);
			this.Controls.Add(this.lblTable);
			this.Controls.Add(this.cboTable);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.lblDesc);
			this.Controls.Add(this.lbldata);
			this.Controls.Add(this.cboEmailField);
			this.Controls.Add(this.lblTitle);
			this.Controls.Add(this.picBackGround);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "MailMergeMerge";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Merge Option - CYVETO Email Merge PRO!";
			this.tabControl1.ResumeLayout(false);
			this.tbBody.ResumeLayout(false);
			this.tbHeader.ResumeLayout(false);
			this.tbFooter.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void getTableListOledb()
		{			
			try
			{					
				cboTable.Items.Clear();
				
				System.Data.OleDb.OleDbConnection ObjConnect = new System.Data.OleDb.OleDbConnection();
				ObjConnect.ConnectionString=clsSettings.GetHashValue("EmailDatabase");				
				ObjConnect.Open(); 	
				
				// The restriction array is catalog, schema, table name, table type; "TABLE" keeps
				// user tables and leaves out views and system tables.
				System.Data.DataTable ObjADOXTableSchema =ObjConnect.GetOleDbSchemaTable( System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] {null, null, null, "TABLE"});

				foreach(System.Data.DataRow ObjRow in ObjADOXTableSchema.Rows) 
				{					
					cboTable.Items.Add(ObjRow["TABLE_NAME"]);
				}
		
				ObjConnect.Close();	
			}
			catch(System.Exception ex)
			{
				System.Windows.Forms.MessageBox.Show("Error -" + ex.Message,"CYVETO Email Merge PRO!",System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Exclamation);
			}			
		}


		private void getTableListSQL()
		{
			cboTable.Items.Clear();
			try
			{
				string constring = clsSettings.GetHashValue("EmailDatabase");
				// The setting holds an OLE DB string, and SqlConnection rejects the Provider
				// keyword, so that exact segment is cut: "Provider=SQLOLEDB.1;Data Source=x"
				// becomes "Data Source=x". Any other spelling or case is left in place.
				constring = constring.Replace("Provider=SQLOLEDB.1;","");

				System.Data.SqlClient.SqlConnection con = new System.Data.SqlClient.SqlConnection(constring);

				string strsql = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME";

				System.Data.SqlClient.SqlDataAdapter ObjSqlDataAdapt = new System.Data.SqlClient.SqlDataAdapter(strsql,con);
				System.Data.DataTable TableList = new System.Data.DataTable();
				// The connection is closed here, so Fill opens it and closes it again itself.
				ObjSqlDataAdapt.Fill(TableList);

				foreach(System.Data.DataRow rRow in TableList.Rows)
				{					
					cboTable.Items.Add(rRow["TABLE_NAME"]);
				}				
			}
			catch(System.Exception ex)
			{
				System.Windows.Forms.MessageBox.Show("Error -" + ex.Message,"CYVETO Email Merge PRO!",System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Exclamation);
			}
		}


		private void getFieldListOLEDB()
		{
			cboEmailField.Items.Clear();
			try
			{
				System.Data.OleDb.OleDbConnection ObjConnect = new System.Data.OleDb.OleDbConnection();
				ObjConnect.ConnectionString=clsSettings.GetHashValue("EmailDatabase");				
				ObjConnect.Open(); 

				// The table name goes in the third restriction slot. With no table selected
				// SelectedItem is null, ToString throws, and the catch reports it.
				System.Data.DataTable ObjADOXColumnSchema =ObjConnect.GetOleDbSchemaTable( System.Data.OleDb.OleDbSchemaGuid.Columns, new object[] { null, null, cboTable.SelectedItem.ToString(), null});

				foreach(System.Data.DataRow ObjRow in ObjADOXColumnSchema.Rows) 
				{
					cboEmailField.Items.Add(ObjRow["COLUMN_NAME"]);
				}
				ObjConnect.Close();				
			}
			catch(System.Exception ex)
			{
				System.Windows.Forms.MessageBox.Show("Error -" + ex.Message,"CYVETO Email Merge PRO!",System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Exclamation);
			}			
		}

        private void getFieldListSQL()
        {
            cboEmailField.Items.Clear();

            try
            {
                string constring = clsSettings.GetHashValue("EmailDatabase");
                constring = constring.Replace("Provider=SQLOLEDB.1;","");

                string strsql = "select * from Information_Schema.Columns where Table_Name=@TableName";

                System.Data.SqlClient.SqlDataAdapter ObjSqlDataAdapt = new System.Data.SqlClient.SqlDataAdapter(strsql,constring);
                // The name is bound as a parameter; Convert.ToString turns a null selection into
                // an empty string, which matches no rows and leaves the list empty.
                ObjSqlDataAdapt.SelectCommand.Parameters.AddWithValue("@TableName", Convert.ToString(cboTable.SelectedItem));
                System.Data.DataTable TableList = new System.Data.DataTable();

                ObjSqlDataAdapt.Fill(TableList);

                foreach(System.Data.DataRow rRow in TableList.Rows)
                {
                    cboEmailField.Items.Add(rRow["COLUMN_NAME"]);
                }
            }
            catch(System.Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("Error -" + ex.Message,"CYVETO Email Merge PRO!",System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }

		private void cboTable_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			string s_m = clsSettings.GetHashValue("EmailDatabase");
			
			if(clsMailMergeFunctions.blSQLDB == false)
			{
				getFieldListOLEDB();
			}
			else
			{
				getFieldListSQL();
			}
		}

		/// <summary>
		/// The prompts come first because ticking a box here changes which texts are saved below.
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
			if(chkHeader.Checked == false && txtHeader.Text.Trim() != "")
			{
				if(System.Windows.Forms.MessageBox.Show("Do you want to tick the checkbox 'Use Header'?","Unchecked Header",System.Windows.Forms.MessageBoxButtons.YesNo ,System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
				{
					chkHeader.Checked = true;
				}
			}
			
			if(chkFooter.Checked == false && txtFooter.Text.Trim() != "")
			{
				if(System.Windows.Forms.MessageBox.Show("Do you want to tick the checkbox 'Use Footer'?","Unchecked Footer",System.Windows.Forms.MessageBoxButtons.YesNo ,System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
				{
					chkFooter.Checked = true;
				}
			}

			if(chkHeader.Checked == true && txtHeader.Text.Trim() != "")
			{
				clsMailMergeFunctions.sMessageHeader = txtHeader.Text;
			}
			else
			{
				clsMailMergeFunctions.sMessageHeader = "";
			}
			
			// The body is saved whether or not chkBody is ticked; that box only governs loading
			// the file.
			if(txtBody.Text.Trim() != "")
			{
				clsMailMergeFunctions.sMessageBody = txtBody.Text;				
			}
			else
			{
				clsMailMergeFunctions.sMessageBody = "";
			}

			if(chkFooter.Checked == true && txtFooter.Text.Trim() != "")
			{
				clsMailMergeFunctions.sMessageFooter = txtFooter.Text;				
			}
			else
			{
				clsMailMergeFunctions.sMessageFooter = "";
			}
			
			//chk the fields in database
			string strErr = clsSettings.checkFieldsAgainstDB(Convert.ToBoolean(clsSettings.GetHashValue("EmailHTMLFormat")), txtHeader.Text,txtBody.Text,txtFooter.Text);
			
			// "0" and "1" both count as success; any other returned string is shown as the error
			// text.
			if(strErr == "0" || strErr == "1")
			{
				clsMailMergeFunctions.bHeader = chkHeader.Checked;
				clsMailMergeFunctions.bFooter = chkFooter.Checked;
				// Hide keeps the instance and its controls alive instead of disposing them.
				Hide();
			}
			else
			{
				// error
				System.Windows.Forms.MessageBox.Show("Please use correct field names! System error message:" + strErr,"Error on Merge field");
				// OK's own dialog result would otherwise close a modal dialog.
				DialogResult = System.Windows.Forms.DialogResult.None;
			}
					
		}

		/// <summary>
		/// Inserts the dropped field at the caret wrapped in «». Example: text "Dear ," with caret
		/// at 5 and "FirstName" dropped gives "Dear «FirstName»," with 11 characters (9 + 2
		/// brackets) selected from 5.
		/// </summary>
		private void txtHeader_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			int sPos;
			string sTmp;

			string str = e.Data.GetData(System.Windows.Forms.DataFormats.Text).ToString();

			// The caret is read before the text is reassigned, since setting Text resets the
			// selection.
			sPos = txtHeader.SelectionStart;

			sTmp = txtHeader.Text.Substring(sPos);

			txtHeader.Text = txtHeader.Text.Substring(0, sPos);

			txtHeader.Text = txtHeader.Text + "«" + str + "»";

			txtHeader.Text = txtHeader.Text + sTmp;

			// Keeps the inserted placeholder highlighted so the user sees where it landed.
			txtHeader.HideSelection = false;
			txtHeader.Focus();
			txtHeader.Select(sPos,str.Length + 2);
			txtHeader.ScrollToCaret();
		}

		/// <summary>
		/// Only plain text is accepted, shown as Copy, which is one of the effects the field list
		/// offers in DoDragDrop.
		/// </summary>
		private void txtHeader_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text))
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Copy;
			}
			else
			{
				e.Effect = System.Windows.Forms.DragDropEffects.None;
			}
		}

		/// <summary>
		/// The drag carries the selected column name as text. It returns early when the list is
		/// empty or nothing is selected, so no drag starts.
		/// </summary>
		private void cboEmailField_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (cboEmailField.Items.Count <1 || cboEmailField.SelectedIndex < 0)
				return;

			cboEmailField.DoDragDrop( cboEmailField.Items[cboEmailField.SelectedIndex].ToString(),System.Windows.Forms.DragDropEffects.Copy | System.Windows.Forms.DragDropEffects.Move | System.Windows.Forms.DragDropEffects.Scroll);
		}

		/// <summary>
		/// Same insertion as txtHeader_DragDrop, applied to the body text box.
		/// </summary>
		private void txtBody_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			int sPos;
			string sTmp;

			string str = e.Data.GetData(System.Windows.Forms.DataFormats.Text).ToString();

			sPos = txtBody.SelectionStart;

			sTmp = txtBody.Text.Substring(sPos);

			txtBody.Text = txtBody.Text.Substring(0, sPos);

			txtBody.Text = txtBody.Text + "«" + str + "»";

			txtBody.Text = txtBody.Text + sTmp;

			txtBody.HideSelection = false;
			txtBody.Focus();
			txtBody.Select(sPos,str.Length + 2);
			txtBody.ScrollToCaret();
		}

		/// <summary>
		/// Same text-only acceptance as the header box.
		/// </summary>
		private void txtBody_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text))
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Copy;
			}
			else
			{
				e.Effect = System.Windows.Forms.DragDropEffects.None;
			}
		}

		/// <summary>
		/// Same insertion as txtHeader_DragDrop, applied to the footer text box.
		/// </summary>
		private void txtFooter_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			int sPos;
			string sTmp;

			string str = e.Data.GetData(System.Windows.Forms.DataFormats.Text).ToString();

			sPos = txtFooter.SelectionStart;

			sTmp = txtFooter.Text.Substring(sPos);

			txtFooter.Text = txtFooter.Text.Substring(0, sPos);

			txtFooter.Text = txtFooter.Text + "«" + str + "»";

			txtFooter.Text = txtFooter.Text + sTmp;

			txtFooter.HideSelection = false;
			txtFooter.Focus();
			txtFooter.Select(sPos,str.Length + 2);
			txtFooter.ScrollToCaret();
		}

		/// <summary>
		/// Same text-only acceptance as the header box.
		/// </summary>
		private void txtFooter_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text))
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Copy;
			}
			else
			{
				e.Effect = System.Windows.Forms.DragDropEffects.None;
			}
		}

		/// <summary>
		/// Reads the body either over HTTP or from a local file, as UTF-8 in both cases, as the sending
		/// process and the test mail do. A body that cannot be read is reported and left empty.
		/// </summary>
		private string GetBody(string spath)
		{			
			// Only the parentheses that the label puts around the path come off, so a folder name
			// such as "Program Files (x86)" stays whole.
			spath = spath.Substring(1, spath.Length - 2);
			
			// The label text always holds at least "()", so the Substring above cannot go out of
			// range. An empty setting yields an empty path, which fails to open and is reported.
			System.IO.StreamReader SR;
			string s = String.Empty;
			try
			{
				if(spath.ToLower().IndexOf("http://") > -1)
				{
					System.Net.HttpWebRequest wr = (System.Net.HttpWebRequest)System.Net.WebRequest.Create(spath);
					System.Net.HttpWebResponse wra = (System.Net.HttpWebResponse)wr.GetResponse();
					SR = new System.IO.StreamReader(wra.GetResponseStream(),System.Text.Encoding.UTF8);
				}
				else
				{
					SR = new System.IO.StreamReader(spath,System.Text.Encoding.UTF8);
				}

				s = SR.ReadToEnd();
				// Closing the reader also closes the file or the web response under it.
				SR.Close();
			}
			catch(Exception ex)
			{
				// After a failure s is still String.Empty, so the caller puts an empty body in the
				// text box.
				System.Windows.Forms.MessageBox.Show("The newsletter (" + spath + ") cannot be read. System error message:" + ex.Message,"Error on Newsletter");
			}

			return s;
		}

		/// <summary>
		/// Each tick re-reads the file from the label path; unticking clears the body, including
		/// any edits made to it.
		/// </summary>
		private void chkBody_CheckedChanged(object sender, System.EventArgs e)
		{
			if(chkBody.Checked == true)
			{
				txtBody.Text = GetBody(lblBodyPath.Text);
			}
			else
			{				
				txtBody.Text = "";
			}
		}

		private void btnPreview_Click(object sender, System.EventArgs e)
		{
			string sTemFolder = string.Empty;
			sTemFolder = System.IO.Path.GetTempPath();
			
			// The name is built from local time down to the second without zero padding, e.g.
			// month 9 stays "9". Two previews within one second get the same name, and the later
			// one overwrites the earlier.
			this.strTempFileName = sTemFolder + DateTime.Now.Year +  "_" + DateTime.Now.Month +  "_" + DateTime.Now.Day + "_" + DateTime.Now.Hour  + "_" + DateTime.Now.Minute + "_" + DateTime.Now.Second +  ".htm";
			
			System.Diagnostics.Process p;
			System.Diagnostics.ProcessStartInfo ps;
			
			p = new System.Diagnostics.Process();
			// The browser is given the temp file as its argument; it is started only after the
			// file is written and closed below.
			ps = new System.Diagnostics.ProcessStartInfo("iexplore",this.strTempFileName);
			
			string sHeader = string.Empty;
			string sBody = string.Empty;
			string sFooter = string.Empty;

			// Header and footer follow the same inclusion rule as btnOK_Click, so the preview
			// matches what OK would save.
			if(chkHeader.Checked == true && txtHeader.Text.Trim() != "")
			{
				sHeader = txtHeader.Text;				
			}
			else
			{
				sHeader = "";             
			}
			
			if(txtBody.Text.Trim() != "")
			{
				sBody = txtBody.Text;				
			}
			else
			{
				sBody = "";
			}

			if(chkFooter.Checked == true && txtFooter.Text.Trim() != "")
			{
				sFooter = txtFooter.Text;				
			}
			else
			{
				sFooter = "";				
			}

			string strBodyText = clsSettings.GetBodyText(Convert.ToBoolean(clsSettings.GetHashValue("EmailHTMLFormat")), sHeader,sBody,sFooter);

			System.IO.StreamWriter SW = new System.IO.StreamWriter(strTempFileName);
			
			SW.Write(strBodyText);
			// Closing flushes the text to disk before the browser opens the file.
			SW.Close();

			p.StartInfo = ps;
			p.Start();

			System.IO.FileInfo fileInfo = new System.IO.FileInfo(strTempFileName);

			long lngFileSize = fileInfo.Length;

			// The size is that of the written file, measured after the browser has been launched;
			// above 70000 bytes the user only gets a warning.
			if(lngFileSize > 70000)
			{
				System.Windows.Forms.MessageBox.Show("Your mail body size is quite large (" + lngFileSize.ToString() + " bytes). Please check it out!","Large Email");			
			}

			// The size is kept as a string in shared state for use elsewhere.
			clsMailMergeFunctions.slongFileSize = lngFileSize.ToString();			
		}

		/// <summary>
		/// Runs the same field validation as OK but changes no state and leaves the dialog open.
		/// </summary>
		private void btnCheck_Click(object sender, System.EventArgs e)
		{
			//chk the fields in database
			string strErr = clsSettings.checkFieldsAgainstDB(Convert.ToBoolean(clsSettings.GetHashValue("EmailHTMLFormat")), this.txtHeader.Text,this.txtBody.Text,this.txtFooter.Text);
			
			// The same two success codes as in btnOK_Click.
			if(strErr == "0" || strErr == "1")
			{
				System.Windows.Forms.MessageBox.Show("Successfull!");            
			}
			else
			{
				System.Windows.Forms.MessageBox.Show("Please use correct field names! System error message:" + strErr,"Error on Merge field");            
			}
		}
	}
}
