/*
 * Lets the user pick where mail-merge recipients come from: a connection string to an Access (Jet
 * OLE DB) or SQL Server database, then either a table with its email column or a free SQL
 * statement. Load restores saved choices through clsSettings and fills the table list. Picking a
 * table fills the column list, and leaving an edited connection box re-lists the tables.
 * getTableList also sets the shared clsMailMergeFunctions.blSQLDB flag by the provider it detects.
 * When the wizard leaves the page, or before the recipient preview opens, SaveData validates the
 * inputs and writes them to an XML settings file in the application folder.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data;

namespace MailMergePRO
{
	public partial class MailMergeStep4 : BaseWizardForm
	{
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RadioButton rdbtnSQL;
		private System.Windows.Forms.RadioButton rdbtnSelect;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.ComboBox cboTable;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox cboEmailField;
		private System.Windows.Forms.TextBox txtSQL;
		private System.Windows.Forms.Label lblConnectionString;
		private System.Windows.Forms.Button btnOpen;
		private System.Windows.Forms.TextBox txtConnectionString;
		private System.Windows.Forms.Button btnViewData;
		private System.ComponentModel.IContainer components = null;

		public MailMergeStep4()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Frees the component container only on explicit disposal, then lets the base form release
		/// its own resources.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Lays out the page: both combos start with one placeholder item, table mode starts
		/// checked, and the event handlers are wired here. Controls inherited from BaseWizardForm
		/// get this page's title and text. Each SetChildIndex(…, 0) brings a control to the front,
		/// so the later calls end up on top.
		/// </summary>
		private void InitializeComponent()
		{
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rdbtnSQL = new System.Windows.Forms.RadioButton();
            this.rdbtnSelect = new System.Windows.Forms.RadioButton();
            this.label2 = new System.Windows.Forms.Label();
            this.cboTable = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.cboEmailField = new System.Windows.Forms.ComboBox();
            this.txtSQL = new System.Windows.Forms.TextBox();
            this.lblConnectionString = new System.Windows.Forms.Label();
            this.btnOpen = new System.Windows.Forms.Button();
            this.txtConnectionString = new System.Windows.Forms.TextBox();
            this.btnViewData = new System.Windows.Forms.Button();
            this.groupBox2.SuspendLayout();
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
            this.lblTitle.Text = "Who do you want to send to?";
            // 
            // picLogo
            // 
            this.picLogo.Location = new System.Drawing.Point(614, 8);
            this.picLogo.Name = "picLogo";
            // 
            // lblDesc
            // 
            this.lblDesc.Name = "lblDesc";
            this.lblDesc.Text = "Select database for recepient List.";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.rdbtnSQL);
            this.groupBox2.Controls.Add(this.rdbtnSelect);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.cboTable);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.cboEmailField);
            this.groupBox2.Controls.Add(this.txtSQL);
            this.groupBox2.Location = new System.Drawing.Point(169, 176);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(480, 184);
            this.groupBox2.TabIndex = 85;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "SQL Query";
            // 
            // rdbtnSQL
            // 
            this.rdbtnSQL.Location = new System.Drawing.Point(16, 96);
            this.rdbtnSQL.Name = "rdbtnSQL";
            this.rdbtnSQL.TabIndex = 81;
            this.rdbtnSQL.Text = "Use SQL";
            this.rdbtnSQL.CheckedChanged += new System.EventHandler(this.rdbtnSQL_CheckedChanged);
            // 
            // rdbtnSelect
            // 
            this.rdbtnSelect.Checked = true;
            this.rdbtnSelect.Location = new System.Drawing.Point(16, 16);
            this.rdbtnSelect.Name = "rdbtnSelect";
            this.rdbtnSelect.Size = new System.Drawing.Size(176, 24);
            this.rdbtnSelect.TabIndex = 80;
            this.rdbtnSelect.TabStop = true;
            this.rdbtnSelect.Text = "Use the following selection";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(56, 128);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(376, 16);
            this.label2.TabIndex = 79;
            this.label2.Text = "SQL Statement: e.g. SELECT Email FROM Client";
            // 
            // cboTable
            // 
            this.cboTable.Items.AddRange(new object[] {
            "<Select table>"});
            this.cboTable.Location = new System.Drawing.Point(56, 64);
            this.cboTable.Name = "cboTable";
            this.cboTable.Size = new System.Drawing.Size(192, 21);
            this.cboTable.TabIndex = 1;
            this.cboTable.SelectedIndexChanged += new System.EventHandler(this.cboTable_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(272, 48);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(144, 16);
            this.label3.TabIndex = 78;
            this.label3.Text = "Email Field:";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(56, 48);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(144, 16);
            this.label4.TabIndex = 75;
            this.label4.Text = "Table:";
            // 
            // cboEmailField
            // 
            this.cboEmailField.Items.AddRange(new object[] {
            "<Select table>"});
            this.cboEmailField.Location = new System.Drawing.Point(272, 64);
            this.cboEmailField.Name = "cboEmailField";
            this.cboEmailField.Size = new System.Drawing.Size(192, 21);
            this.cboEmailField.TabIndex = 2;
            // 
            // txtSQL
            // 
            this.txtSQL.Location = new System.Drawing.Point(56, 152);
            this.txtSQL.Name = "txtSQL";
            this.txtSQL.Size = new System.Drawing.Size(408, 20);
            this.txtSQL.TabIndex = 3;
            this.txtSQL.Text = "";
            // 
            // lblConnectionString
            // 
            this.lblConnectionString.Location = new System.Drawing.Point(169, 89);
            this.lblConnectionString.Name = "lblConnectionString";
            this.lblConnectionString.Size = new System.Drawing.Size(280, 16);
            this.lblConnectionString.TabIndex = 84;
            this.lblConnectionString.Text = "Connection String to Database:";
            // 
            // btnOpen
            // 
            this.btnOpen.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnOpen.Location = new System.Drawing.Point(609, 145);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(40, 24);
            this.btnOpen.TabIndex = 83;
            this.btnOpen.Text = "...";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // txtConnectionString
            // 
            this.txtConnectionString.Location = new System.Drawing.Point(169, 113);
            this.txtConnectionString.Multiline = true;
            this.txtConnectionString.Name = "txtConnectionString";
            this.txtConnectionString.Size = new System.Drawing.Size(440, 56);
            this.txtConnectionString.TabIndex = 82;
            this.txtConnectionString.Text = "";
            this.txtConnectionString.Leave += new System.EventHandler(this.txtConnectionString_Leave);
            // 
            // btnViewData
            // 
            this.btnViewData.Location = new System.Drawing.Point(544, 368);
            this.btnViewData.Name = "btnViewData";
            this.btnViewData.Size = new System.Drawing.Size(104, 24);
            this.btnViewData.TabIndex = 86;
            this.btnViewData.Text = "View Recipients";
            this.btnViewData.Click += new System.EventHandler(this.btnViewData_Click);
            // 
            // MailMergeStep4
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(686, 451);
            this.Controls.Add(this.btnViewData);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.lblConnectionString);
            this.Controls.Add(this.btnOpen);
            this.Controls.Add(this.txtConnectionString);
            this.Name = "MailMergeStep4";
            this.Load += new System.EventHandler(this.MailMergeStep4_Load);
            this.Controls.SetChildIndex(this.txtConnectionString, 0);
            this.Controls.SetChildIndex(this.btnOpen, 0);
            this.Controls.SetChildIndex(this.lblConnectionString, 0);
            this.Controls.SetChildIndex(this.groupBox2, 0);
            this.Controls.SetChildIndex(this.btnViewData, 0);
            this.Controls.SetChildIndex(this.pictureBox2, 0);
            this.Controls.SetChildIndex(this.picBackGround, 0);
            this.Controls.SetChildIndex(this.picLogo, 0);
            this.Controls.SetChildIndex(this.lblTitle, 0);
            this.Controls.SetChildIndex(this.lblDesc, 0);
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);

		}

        /// <summary>
        /// Fills the table list for a Jet connection from the provider's schema rowset rather than
        /// a query. An open or schema failure is shown in a message box and leaves the list empty,
        /// since it was cleared first.
        /// </summary>
        private void getTableListOledb()
        {
            try
            {

                this.cboTable.Items.Clear();
                System.Data.OleDb.OleDbConnection myOleDbConnection = new System.Data.OleDb.OleDbConnection();
                myOleDbConnection.ConnectionString = txtConnectionString.Text;
                myOleDbConnection.Open();

                System.Data.DataTable myTable;
                // Restrictions are catalog, schema, table name and table type; "TABLE" keeps user
                // tables and leaves out views and system tables.
                myTable = myOleDbConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });

                foreach (System.Data.DataRow myRows in myTable.Rows)
                {
                    cboTable.Items.Add(myRows["TABLE_NAME"]);
                }
                myOleDbConnection.Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error -" + ex.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

            }
        }

        /// <summary>
        /// SQL Server version of the table listing; it queries INFORMATION_SCHEMA for base tables
        /// sorted by name, so views are not offered.
        /// </summary>
        private void getTableListSQL()
        {
            this.cboTable.Items.Clear();
            string sSQLConnString = null;
            string sSQL = null;

            try
            {
                sSQLConnString = txtConnectionString.Text;
                // SqlConnection rejects a Provider keyword, so the OLE DB provider part of the
                // string is removed; the match is exact and case-sensitive, so any other spelling
                // stays in.
                sSQLConnString = sSQLConnString.Replace("Provider=SQLOLEDB.1;", "");
                System.Data.SqlClient.SqlConnection myConnection = new System.Data.SqlClient.SqlConnection(sSQLConnString);
                sSQL = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES " + "WHERE TABLE_TYPE = 'BASE TABLE' " + "ORDER BY TABLE_NAME";

                System.Data.SqlClient.SqlDataAdapter dapListTable = new System.Data.SqlClient.SqlDataAdapter(sSQL, myConnection);
                System.Data.DataTable TableListing = new System.Data.DataTable();

                // Fill opens the closed connection itself and closes it again afterwards.
                dapListTable.Fill(TableListing);

                foreach (System.Data.DataRow myrow in TableListing.Rows)
                {
                    cboTable.Items.Add(myrow["TABLE_NAME"]);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error -" + ex.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

            }

        }

        /// <summary>
        /// Lists the columns of the selected table for a Jet connection so one can be chosen as the
        /// email field; errors are shown and leave the cleared list empty.
        /// </summary>
        private void getFieldListOLEDB()
        {
            this.cboEmailField.Items.Clear();

            try
            {
                System.Data.OleDb.OleDbConnection myOleDbConnection = new System.Data.OleDb.OleDbConnection();
                myOleDbConnection.ConnectionString = txtConnectionString.Text;
                myOleDbConnection.Open();

                System.Data.DataTable myTable;
                // Restrictions are catalog, schema, table, column; only the table slot is filled.
                // As in getFieldListSQL, no selected table gives an empty name and no columns.
                myTable = myOleDbConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, new object[] { null, null, Convert.ToString(cboTable.SelectedItem), null }); //column

                foreach (System.Data.DataRow myRows in myTable.Rows)
                {
                    cboEmailField.Items.Add(myRows["COLUMN_NAME"]);
                }

                myOleDbConnection.Close();

            }
            catch (Exception ex)
            {
                MessageBox.Show("Error -" + ex.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// SQL Server version of the column listing; the adapter builds its own connection from the
        /// cleaned string.
        /// </summary>
        private void getFieldListSQL()
        {
            this.cboEmailField.Items.Clear();
            string sSQLConnString = null;
            string sSQL = null;

            try
            {
                sSQLConnString = txtConnectionString.Text;
                sSQLConnString = sSQLConnString.Replace("Provider=SQLOLEDB.1;", "");

                sSQL = "select * from Information_Schema.Columns where Table_Name=@TableName";

                System.Data.SqlClient.SqlDataAdapter dapListFields = new System.Data.SqlClient.SqlDataAdapter(sSQL, sSQLConnString);
                // The table name goes in as a parameter rather than into the SQL text, so it is
                // compared as a plain value.
                dapListFields.SelectCommand.Parameters.AddWithValue("@TableName", Convert.ToString(cboTable.SelectedItem));
                System.Data.DataTable FieldListing = new System.Data.DataTable();
                dapListFields.Fill(FieldListing);

                foreach (System.Data.DataRow myRows in FieldListing.Rows)
                {
                    cboEmailField.Items.Add(myRows["COLUMN_NAME"]);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error -" + ex.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        // Picks an Access database file and builds its connection string, in the same form that
        // Load builds for the sample database, then lists its tables.
        private void btnOpen_Click(object sender, System.EventArgs e)
        {
            OpenFileDialog dlgDatabase = new OpenFileDialog();
            dlgDatabase.Filter = "Access databases (*.mdb)|*.mdb|All files (*.*)|*.*";
            if (dlgDatabase.ShowDialog() != DialogResult.OK)
                return;

            // Any earlier string is replaced; the Jet provider name makes getTableList take the
            // OLE DB path.
            txtConnectionString.Text = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dlgDatabase.FileName + ";Persist Security Info=False";
            getTableList();
        }

        private void btnBack_Click(object sender, System.EventArgs e)
        {

        }

        /// <summary>
        /// Validates, then stores only the values of the current mode; the other mode's values stay
        /// as they were in the settings file. Returns true only when validation passed and no write
        /// reported an error.
        /// </summary>
        private bool SaveData()
        {
            if (ValidateStepChecks() == false)
                return false;

            // The messages of failed writes; UpdateSettingsIntoXML returns them rather than throwing.
            string err = "";
            if (rdbtnSQL.Checked)
            {
                try
                {
                    // The statement is stored in upper case, so for example "select Email from
                    // Client" is saved as "SELECT EMAIL FROM CLIENT".
                    err += clsSettings.UpdateSettingsIntoXML("SQL", (txtSQL.Text).ToUpper(), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml");

                }
                catch (Exception exc)
                {
                    // An exception here is shown at once and does not by itself make the method
                    // return false; only text returned into err does.
                    MessageBox.Show("Error -" + exc.Message, clsMailMergeFunctions.strAppName,
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            else
            {
                try
                {
                    err += clsSettings.UpdateSettingsIntoXML("EmailTableName", cboTable.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml");
                    err += clsSettings.UpdateSettingsIntoXML("EmailTableField_Email", cboEmailField.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml");
                }
                catch (Exception exc)
                {
                    MessageBox.Show("Error -" + exc.Message, clsMailMergeFunctions.strAppName,
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            try
            {
                // Both modes save the connection string and the mode; bool.ToString gives "True"
                // or "False", which Load compares case-insensitively with "false".
                err += clsSettings.UpdateSettingsIntoXML("EmailDatabase", txtConnectionString.Text, Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml");
                err += clsSettings.UpdateSettingsIntoXML("SelectTable", rdbtnSelect.Checked.ToString(), Application.StartupPath + "\\CYVETOEmailMergePRO_Settings.xml");


            }
            catch (Exception exc)
            {
                MessageBox.Show("Error -" + exc.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            // A validation failure or a failed write returns false, so the wizard stays here.
            if (err != "")
            {
                MessageBox.Show("Error -" + err, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Called by the wizard base before the page is hidden; GoingNext is not checked, so moving
        /// back also saves and can be blocked by a failed save.
        /// </summary>
        public override bool AboutToHide(bool GoingNext)
        {
            return SaveData();
        }

        #region Page Events
        #region Form
        /// <summary>
        /// Answering No cancels the close and keeps the form; Yes ends the whole application, not
        /// just this page.
        /// </summary>
        private void MailMergeStep4_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Confirm to exit
            if (MessageBox.Show("Do you want to exit " + clsMailMergeFunctions.strAppName + "?",
                clsMailMergeFunctions.strAppName,
                MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
            {
                e.Cancel = true;
                return;
            }

            // Close application
            Application.Exit();
        }
        #endregion
        #endregion

        #region Buttons
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            Application.Exit();
        }
        #endregion

        /// <summary>
        /// Restores the page from the loaded settings in three independent try blocks, so a failure
        /// in one still lets the others run.
        /// </summary>
        private void MailMergeStep4_Load(object sender, System.EventArgs e)
        {
            try
            {
                string EmailDatabase = string.Empty;
                EmailDatabase = clsSettings.GetHashValue("EmailDatabase");

                // Only the name northwind.mdb, in any case, is expanded into a Jet connection
                // string for that file in the application folder; for example, Northwind.mdb
                // becomes "...Data Source=<startup folder>\Northwind.mdb;...". Any other saved
                // value is used as a complete connection string.
                if (EmailDatabase.ToLower() != "northwind.mdb")
                    txtConnectionString.Text = EmailDatabase;
                else
                {
                    txtConnectionString.Text = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Application.StartupPath + "\\" + EmailDatabase + ";Persist Security Info=False";
                }

                // An empty saved value skips the table lookup, so nothing connects until the user
                // supplies a string.
                if (txtConnectionString.Text.Length > 0)
                    getTableList();

            }
            catch (Exception exc)
            {
                MessageBox.Show("Error locating XML files in the same folder as the application. \n" +
                    "  Error details: " + exc.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

            try
            {
                // The table is set before the email field because matching a listed table can
                // raise SelectedIndexChanged, which clears and reloads the field list.
                cboTable.Text = clsSettings.GetHashValue("EmailTableName");
                cboEmailField.Text = clsSettings.GetHashValue("EmailTableField_Email");
                txtSQL.Text = clsSettings.GetHashValue("SQL");
            }
            catch (Exception exc)
            {
                MessageBox.Show("Error locating XML files in the same folder as the application. \n" +
                    "  Error details: " + exc.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

            try
            {
                // Any value other than "false" selects table mode. rdbtnSelect already starts
                // checked, so that branch raises no change event and disables the SQL box itself.
                if (clsSettings.GetHashValue("SelectTable").ToLower() != "false")
                {
                    rdbtnSelect.Checked = true;
                    txtSQL.Enabled = false;
                }
                else
                {
                    // This raises rdbtnSQL_CheckedChanged, which disables the combos and hides
                    // View Recipients; the lines after repeat the disabling.
                    rdbtnSQL.Checked = true;

                    cboEmailField.Enabled = false;
                    cboTable.Enabled = false;
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show("Error locating XML files in the same folder as the application. \n" +
                    "  Error details: " + exc.Message, clsMailMergeFunctions.strAppName,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
		}

		/// <summary>
		/// A connection string typed or changed here lists its tables the way Load does for the
		/// saved one, and sets the database type that the later steps follow.
		/// </summary>
		private void txtConnectionString_Leave(object sender, System.EventArgs e)
		{
			// Modified is set by user edits, so tabbing through without typing does not reconnect.
			// Resetting it stops a second lookup on the next leave when nothing changed.
			if(!txtConnectionString.Modified)
				return;
			txtConnectionString.Modified = false;
			getTableList();
		}

		/// <summary>
		/// Lists the tables of the database that the connection string names and sets the
		/// database type that the later steps follow.
		/// </summary>
		private void getTableList()
		{
			// The provider is judged from the text. Jet is tested first, so a Jet string whose
			// path contains "sql" still counts as Jet. The > 0 test ignores a match at the first
			// character; in "Provider=Microsoft.Jet..." the word "jet" is at index 19. A string
			// with neither leaves the list and blSQLDB unchanged.
			if (txtConnectionString.Text.ToLower().IndexOf("jet") > 0)
			{
				this.getTableListOledb();
				clsMailMergeFunctions.blSQLDB = false;
			}
			else if (txtConnectionString.Text.ToLower().IndexOf("sql") > 0)
			{
				getTableListSQL();
				clsMailMergeFunctions.blSQLDB = true;
			}
		}

		/// <summary>
		/// Uses the same provider test as getTableList to pick which column listing to run for the
		/// new table.
		/// </summary>
		private void cboTable_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(txtConnectionString.Text.ToLower().IndexOf("jet")>0)
				this.getFieldListOLEDB();
			else if(txtConnectionString.Text.ToLower().IndexOf("sql")>0)
				this.getFieldListSQL();
		}

		/// <summary>
		/// Checks the connection string, then only the inputs of the chosen mode. It stops at the
		/// first gap, shows a warning and moves focus to the empty control.
		/// </summary>
		private bool ValidateStepChecks()
		{
			bool blRetv=true;
			string sRetv=String.Empty;
			if(txtConnectionString.Text==String.Empty)
			{
				MessageBox.Show("Please fill in the database connection string!", clsMailMergeFunctions.strAppName,
					MessageBoxButtons.OK, MessageBoxIcon.Warning);
				txtConnectionString.Focus();
				blRetv=false;
				return blRetv;
			}

			if(rdbtnSelect.Checked)
			{
				if(cboTable.Text == String.Empty)
				{
					MessageBox.Show("Please select a 'Table' from the list!",clsMailMergeFunctions.strAppName,
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
					cboTable.Focus();
					blRetv=false;
					return blRetv;
				}

				if(cboEmailField.Text == String.Empty)
				{
					MessageBox.Show("Please select an 'Email Field' from the list!",clsMailMergeFunctions.strAppName,
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
					cboEmailField.Focus();
					blRetv=false;
					return blRetv;
				}
			}
			else if(rdbtnSQL.Checked)
			{
				if(txtSQL.Text==String.Empty)
				{
					MessageBox.Show("Please enter sql!", clsMailMergeFunctions.strAppName,
						MessageBoxButtons.OK, MessageBoxIcon.Warning);
					txtSQL.Focus();
					blRetv=false;
					return blRetv;
				}
			}
			return blRetv;
		}

		/// <summary>
		/// Radio buttons in one group uncheck each other, so this handler also runs when
		/// rdbtnSelect is chosen and covers both modes.
		/// </summary>
		private void rdbtnSQL_CheckedChanged(object sender, System.EventArgs e)
		{
			if(rdbtnSQL.Checked)
			{
				cboEmailField.Enabled = false;
				cboTable.Enabled = false;
				txtSQL.Enabled = true;
				if(txtSQL.Text==String.Empty)
				{
					// Prefills a query from the current selection; for example, table Client and
					// field Email give "SELECT Email FROM Client". Text already in the box is
					// kept.
					txtSQL.Text = "SELECT "+cboEmailField.Text + " FROM "+cboTable.Text;
				}
				// View Recipients is hidden in SQL mode and shown again in table mode.
				btnViewData.Visible=false;
			}
			else
			{
				cboEmailField.Enabled = true;
				cboTable.Enabled = true;
				txtSQL.Enabled = false;
				btnViewData.Visible=true;
			}

		}

		private void btnViewData_Click(object sender, System.EventArgs e)
		{
			// The current choices are saved first, and a failed save opens nothing; the recipient
			// form is shown modally.
			if(SaveData()==false)
				return;
			MailMergeRecipient FormRecipient = new MailMergeRecipient();
			FormRecipient.ShowDialog();
		}
	}
}
