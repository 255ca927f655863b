/*
 * Shows the rows of the configured email table in a list view, reading through OLE DB or SQL
 * Server depending on clsMailMergeFunctions.blSQLDB. Every load goes through loadDataToListView.
 * It first lets a Prepare method build the columns and fill aylColumnNames, then lets a Fill
 * method query the table and add one item per row, reading fields by those names. Two flags pick
 * the view: only the email field or every table column, and only the first 100 rows or all of
 * them. The two buttons keep that state in their own Text and Enabled values, and the group box
 * caption shows the record count taken when the form is built.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Web.Mail;
using System.Data.OleDb;
using System.Data.SqlClient;

namespace MailMergePRO
{
	/// <summary>
	/// Summary description for MailMergeRecipient.
	/// </summary>
	public class MailMergeRecipient : System.Windows.Forms.Form
	{
		protected System.Windows.Forms.PictureBox picBackGround;
		protected System.Windows.Forms.Label lblTitle;
		private System.Windows.Forms.Label label1;
		protected System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.TabControl tabRecipient;
		private System.Windows.Forms.TabPage tbpgRecipient;
		private System.Windows.Forms.GroupBox grpBxRecipient;
		private System.Windows.Forms.ListView lvRecipient;
		private System.Windows.Forms.Button btnNext100;
		private System.Windows.Forms.Button btnShowAllFields;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		string strConnect = String.Empty;
		/// <summary>
		/// Computed once, when the instance is created; it is kept as a string, and the load
		/// handler parses it, so a non-numeric value makes Int32.Parse throw there.
		/// </summary>
		string strCount = clsSettings.countRecords();
		private static MailMergeRecipient this_form;
		/// <summary>
		/// Creates one shared form on first access and returns that same instance on every later
		/// access.
		/// </summary>
		public static MailMergeRecipient GetMailMergeRecipient
		{
			get
			{
				if (this_form == null)
				{
					this_form = new MailMergeRecipient();
				}
				return this_form;
			}
		}
		/// <summary>
		/// Column names in the same order as the list view columns; the Fill methods read each
		/// row's fields by these names, so a Prepare method must fill it first.
		/// </summary>
		private ArrayList aylColumnNames;
		private OleDbConnection conOleDbConnection;
		private OleDbDataReader reader;
		private SqlConnection conSqlConnection;
		private SqlDataReader sqlreader;

		public MailMergeRecipient()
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
			// Owned components are disposed only on an explicit Dispose, not when called from the
			// finalizer.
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MailMergeRecipient));
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblTitle = new System.Windows.Forms.Label();
			this.tabRecipient = new System.Windows.Forms.TabControl();
			this.tbpgRecipient = new System.Windows.Forms.TabPage();
			this.grpBxRecipient = new System.Windows.Forms.GroupBox();
			this.btnShowAllFields = new System.Windows.Forms.Button();
			this.btnNext100 = new System.Windows.Forms.Button();
			this.lvRecipient = new System.Windows.Forms.ListView();
			this.label1 = new System.Windows.Forms.Label();
			this.btnOK = new System.Windows.Forms.Button();
			this.tabRecipient.SuspendLayout();
			this.tbpgRecipient.SuspendLayout();
			this.grpBxRecipient.SuspendLayout();
			this.SuspendLayout();
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(-112, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(736, 48);
			this.picBackGround.TabIndex = 78;
			this.picBackGround.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(8, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(368, 24);
			this.lblTitle.TabIndex = 79;
			this.lblTitle.Text = "Recipients";
			// 
			// tabRecipient
			// 
			this.tabRecipient.Controls.Add(this.tbpgRecipient);
			this.tabRecipient.Location = new System.Drawing.Point(0, 42);
			this.tabRecipient.Name = "tabRecipient";
			this.tabRecipient.SelectedIndex = 0;
			this.tabRecipient.Size = new System.Drawing.Size(512, 320);
			this.tabRecipient.TabIndex = 80;
			// 
			// tbpgRecipient
			// 
			this.tbpgRecipient.Controls.Add(this.grpBxRecipient);
			this.tbpgRecipient.Location = new System.Drawing.Point(4, 22);
			this.tbpgRecipient.Name = "tbpgRecipient";
			this.tbpgRecipient.Size = new System.Drawing.Size(504, 294);
			this.tbpgRecipient.TabIndex = 0;
			this.tbpgRecipient.Text = "Recipients";
			// 
			// grpBxRecipient
			// 
			this.grpBxRecipient.Controls.Add(this.btnShowAllFields);
			this.grpBxRecipient.Controls.Add(this.btnNext100);
			this.grpBxRecipient.Controls.Add(this.lvRecipient);
			this.grpBxRecipient.Controls.Add(this.label1);
			this.grpBxRecipient.Location = new System.Drawing.Point(4, 2);
			this.grpBxRecipient.Name = "grpBxRecipient";
			this.grpBxRecipient.Size = new System.Drawing.Size(493, 287);
			this.grpBxRecipient.TabIndex = 80;
			this.grpBxRecipient.TabStop = false;
			this.grpBxRecipient.Text = "Recipients";
			// 
			// btnShowAllFields
			// 
			this.btnShowAllFields.Location = new System.Drawing.Point(384, 16);
			this.btnShowAllFields.Name = "btnShowAllFields";
			this.btnShowAllFields.Size = new System.Drawing.Size(96, 23);
			this.btnShowAllFields.TabIndex = 85;
			this.btnShowAllFields.Text = "Show All Fields";
			this.btnShowAllFields.Click += new System.EventHandler(this.btnShowAllFields_Click);
			// 
			// btnNext100
			// 
			this.btnNext100.Location = new System.Drawing.Point(272, 16);
			this.btnNext100.Name = "btnNext100";
			this.btnNext100.Size = new System.Drawing.Size(96, 23);
			this.btnNext100.TabIndex = 84;
			this.btnNext100.Text = "Show All Rows";
			this.btnNext100.Click += new System.EventHandler(this.btnNext100_Click);
			// 
			// lvRecipient
			// 
			this.lvRecipient.AllowColumnReorder = true;
			this.lvRecipient.AllowDrop = true;
			this.lvRecipient.FullRowSelect = true;
			this.lvRecipient.GridLines = true;
			this.lvRecipient.Location = new System.Drawing.Point(8, 48);
			this.lvRecipient.Name = "lvRecipient";
			this.lvRecipient.Size = new System.Drawing.Size(480, 232);
			this.lvRecipient.TabIndex = 82;
			this.lvRecipient.View = System.Windows.Forms.View.Details;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(16, 24);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(273, 16);
			this.label1.TabIndex = 81;
			this.label1.Text = "To sort the list click the appropriate column heading.";
			// 
			// btnOK
			// 
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(424, 376);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 82;
			this.btnOK.Text = "&OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// MailMergeRecipient
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(512, 405);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.tabRecipient);
			this.Controls.Add(this.lblTitle);
			this.Controls.Add(this.picBackGround);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MailMergeRecipient";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Recipients - CYVETO Email Merge PRO!";
			this.Load += new System.EventHandler(this.MailMergeRecipient_Load);
			this.tabRecipient.ResumeLayout(false);
			this.tbpgRecipient.ResumeLayout(false);
			this.grpBxRecipient.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void MailMergeRecipient_Load(object sender, System.EventArgs e)
		{
			// The first view shows only the email field and at most 100 rows.
			loadDataToListView(false, true);
            // For example a count of 80 gives "Recipient (80)", while 250 gives "Recipient (Top
            // 100 of 250)".
            if (Int32.Parse(strCount) < 101){
				grpBxRecipient.Text = "Recipient (" + strCount + ")";
			} else {
				grpBxRecipient.Text = "Recipient (Top 100 of " + strCount + ")";
			}
		}

		private void loadDataToListView(bool blShowAllFields, bool blTop100)
		{
			try
			{
				// Read again on every load, which also restores any provider removal that
				// FillSqlListView made to this field.
				strConnect = clsSettings.GetHashValue("EmailDatabase");

				lvRecipient.Items.Clear();
				// A new list is needed on each load, as the Prepare methods only append to it and
				// old names would otherwise remain.
				aylColumnNames = new ArrayList();
				string strFieldNames = string.Empty;
				// The sort handler is shared and comes from ControlUtility; it is wired once, as each
				// reload would otherwise add it again and a click would flip the order twice.
				lvRecipient.ColumnClick -= new ColumnClickEventHandler(ControlUtility.DefaultControlUtility.listView_ColumnClick);
				lvRecipient.ColumnClick += new ColumnClickEventHandler(ControlUtility.DefaultControlUtility.listView_ColumnClick);

				if (!clsMailMergeFunctions.blSQLDB) 
				{
					PrepareOledbListView(blShowAllFields);

					if (!blShowAllFields) {
						//if show all not checked, only pull back Email Field
						FillOledbListView(clsSettings.GetHashValue("EmailTableField_Email"), blTop100);
					}
					else {
						// With all fields the query selects every column, and the rows are still
						// read by the names the schema returned.
						FillOledbListView("*", blTop100);
					}
				}
				else 
				{
					PrepareSqlListView(blShowAllFields);

					if (!blShowAllFields) {
						//if show all not checked, only pull back Email Field
						FillSqlListView(clsSettings.GetHashValue("EmailTableField_Email"), blTop100);
					}
					else {
						FillSqlListView("*", blTop100);
					}
				}
				lvRecipient.Visible = true;
			}
				
			catch (Exception Ex)
			{
				MessageBox.Show(Ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void PrepareOledbListView(bool blShowAllFields)
		{
			lvRecipient.Items.Clear();
			lvRecipient.Columns.Clear();

			if (!blShowAllFields) 
			{
				lvRecipient.Columns.Add(clsSettings.GetHashValue("EmailTableField_Email"), 100, HorizontalAlignment.Left);
				aylColumnNames.Add(clsSettings.GetHashValue("EmailTableField_Email"));
			}
			else 
			{
				// The connection is opened only to read the schema; the restrictions follow OLE
				// DB's catalog, schema, table, column order, so only the table name filters.
				conOleDbConnection = new OleDbConnection(strConnect);
					conOleDbConnection.Open();

					System.Data.DataTable columns = conOleDbConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns,
						new object[] {null, null, clsSettings.GetHashValue("EmailTableName"), null});

					foreach (System.Data.DataRow row in columns.Rows)
					{
						lvRecipient.Columns.Add(row["COLUMN_NAME"].ToString(), 100, HorizontalAlignment.Left);
						aylColumnNames.Add(row["COLUMN_NAME"]);
					}

				conOleDbConnection.Close();
			}
		}

		private void PrepareSqlListView(bool blShowAllFields)
		{
			lvRecipient.Items.Clear();
			lvRecipient.Columns.Clear();

			if (!blShowAllFields) 
			{
				lvRecipient.Columns.Add(clsSettings.GetHashValue("EmailTableField_Email"), 100, HorizontalAlignment.Left);
				aylColumnNames.Add(clsSettings.GetHashValue("EmailTableField_Email"));
			}
			else 
			{
				string cmd = "select * from Information_Schema.Columns where Table_Name=@TableName";
				// SqlConnection does not accept the Provider keyword of an OLE DB connection
				// string, so it is removed first.
				SqlDataAdapter	thisAdapter = new SqlDataAdapter(cmd, strConnect.Replace("Provider=SQLOLEDB.1;", ""));
				// A null setting is replaced by an empty string so the parameter always carries a
				// value; a missing table name then yields no columns.
				thisAdapter.SelectCommand.Parameters.AddWithValue("@TableName", clsSettings.GetHashValue("EmailTableName") ?? string.Empty);
				DataTable columns = new DataTable();
				thisAdapter.Fill(columns);

				foreach (System.Data.DataRow row in columns.Rows)
				{
					lvRecipient.Columns.Add(row["COLUMN_NAME"].ToString(), 100, HorizontalAlignment.Left);
					aylColumnNames.Add(row["COLUMN_NAME"]);
				}
			}
		}

		private void FillOledbListView(string strFieldNames, bool blTop100)
		{
			lvRecipient.View = View.Details;
			string strTop100 = "";
			if (blTop100) {
				strTop100 = "TOP 100 ";
			}
			// For example field "Email" on table "Contacts" with blTop100 gives "SELECT TOP 100
			// Email FROM Contacts"; with blTop100 false the TOP clause is left out.
			string strSQL = "SELECT " + strTop100 + strFieldNames + " FROM " + clsSettings.GetHashValue("EmailTableName");
			conOleDbConnection = new OleDbConnection(strConnect);
			OleDbCommand oleDBcommand = new OleDbCommand(strSQL, conOleDbConnection);
			try
			{
				conOleDbConnection.Open();
				reader = oleDBcommand.ExecuteReader();

				while (reader.Read()) 
				{
					ListViewItem lvItem;
					// A single column is read by its name: the email field, or a table's only
					// column when "*" was asked for.
					if (aylColumnNames.Count == 1) 
					{
						lvItem = new ListViewItem(reader[aylColumnNames[0].ToString()].ToString());
					}
					else 
					{
						// The first value becomes the item text and the rest become subitems, so
						// each value lines up under its column header.
						lvItem = new ListViewItem(reader[aylColumnNames[0].ToString()].ToString());
						for (int i = 1; i < aylColumnNames.Count; i++) 
						{
							lvItem.SubItems.Add(reader[aylColumnNames[i].ToString()].ToString());
						}
					}
					lvRecipient.Items.Add(lvItem);
				}
			}
			catch (OleDbException ex)
			{
				// Only OLE DB errors are shown here; the finally block closes the connection in
				// every case.
				System.Windows.Forms.MessageBox.Show(ex.Message);
			}
			finally 
			{
				conOleDbConnection.Close();
			}
		}

		private void FillSqlListView(string strFieldNames, bool blTop100)
		{
			string strTop100 = "";
			if (blTop100) {
				strTop100 = "TOP 100 ";
			}
			string strSQL = "SELECT " + strTop100 + strFieldNames + " FROM " + clsSettings.GetHashValue("EmailTableName");

			// The stripped string is stored back into strConnect and stays that way until the next
			// load reads the setting again.
			strConnect = strConnect.Replace("Provider=SQLOLEDB.1;", "");
			conSqlConnection = new SqlConnection(strConnect);
			SqlCommand sqlCommand = new SqlCommand(strSQL, conSqlConnection);
			
			try 
			{
				conSqlConnection.Open();
				sqlreader = sqlCommand.ExecuteReader();

				while (sqlreader.Read()) 
				{
					ListViewItem lvItem;
					if (aylColumnNames.Count == 1) 
					{
						lvItem = new ListViewItem(sqlreader[aylColumnNames[0].ToString()].ToString());
					}
					else 
					{
						// Same layout as the OLE DB path: the first field is the item text, the
						// later fields are subitems in column order.
						lvItem = new ListViewItem(sqlreader[aylColumnNames[0].ToString()].ToString());
						for (int i = 1; i < aylColumnNames.Count; i++) 
						{
							lvItem.SubItems.Add(sqlreader[aylColumnNames[i].ToString()].ToString());
						}
					}
					lvRecipient.Items.Add(lvItem);
				} 
			}
			catch (SqlException ex) 
			{
				// Only SQL errors are caught here; others pass up to the message box in
				// loadDataToListView, after the finally block closes the connection.
				System.Windows.Forms.MessageBox.Show("Cannot open connection!   Error details:" + ex.Message);
			}
			finally 
			{
				conSqlConnection.Close();
			}
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			try 
			{
				// Only the connection for the active database type is created, so the other field
				// can still be null; the empty catch lets that case pass.
				if (conOleDbConnection.State == ConnectionState.Open) 
				{
					conOleDbConnection.Close();
				}
			}
			catch{}

			try 
			{
				if (conSqlConnection.State == ConnectionState.Open) 
				{
					conSqlConnection.Close();
				}
			}
			catch{}

			this.Close();
		}

		private void btnNext100_Click(object sender, System.EventArgs e)
		{
			if(MessageBox.Show("This can be a lengthy operation. Do you want to continue?", "CYVETO Email Merge PRO!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
			{
				return;
			}
			// Disabling the button records that all rows are now loaded; btnShowAllFields reads
			// this to keep later reloads unlimited.
			btnNext100.Enabled = false;
			grpBxRecipient.Text = "Recipient (" + strCount + ")";

			// The other button's text tells which field mode is on: while it reads "Show All
			// Fields", only the email field is shown.
			if (btnShowAllFields.Text == "Show All Fields"){
				loadDataToListView(false, false);
			} else {
				loadDataToListView(true, false);
			}
		}

		private void btnShowAllFields_Click(object sender, System.EventArgs e)
		{
			bool blTop100 = false;
			// While "Show All Rows" is still enabled the list is limited to 100 rows, so switching
			// fields keeps that limit.
			if (btnNext100.Enabled) { 
				blTop100 = true;
			}
			if (btnShowAllFields.Text == "Show All Fields"){
				loadDataToListView(true, blTop100);
				// The button now offers the opposite view, and its width grows to fit the longer
				// text.
				btnShowAllFields.Text = "Show Email Field";
				btnShowAllFields.Width = 102;
			} else {
				loadDataToListView(false, blTop100);
				btnShowAllFields.Text = "Show All Fields";
				btnShowAllFields.Width = 96;
			}
		}
	}
}
