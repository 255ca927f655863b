/*
 * Lists the .xml log files from the SentLog folder under the application's startup directory in a
 * grid, one row per file. Each row holds the file's name and last write time, plus fields split
 * from the comma-separated status text that clsEmailLogWriter.ReadStatusXML returns for that file.
 * DataGridButtonAction, given the file-name column's mapping name, stores the row's value and
 * closes the form, after which SelectedLog returns it. If the folder is missing, or building the
 * grid throws, the form closes during Load.
 */
using System;
using System.Data;

namespace MailMergePRO
{
	public class PreviousLogs : System.Windows.Forms.Form
	{
		private System.ComponentModel.Container components = null;
		internal System.Windows.Forms.DataGrid dgdLogFile;
		protected System.Windows.Forms.Label lblTitle;
		protected System.Windows.Forms.PictureBox picBackGround;
		protected System.Windows.Forms.Label lblDesc;
		/// <summary>
		/// Set only in two places: to the clicked file name, or to an empty string when the folder
		/// is missing. It stays null if the form closes any other way, such as after a binding
		/// error.
		/// </summary>
		private string _selectedLog;

		public PreviousLogs()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				if( components != null ) 	components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.dgdLogFile = new System.Windows.Forms.DataGrid();
			this.lblTitle = new System.Windows.Forms.Label();
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblDesc = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.dgdLogFile)).BeginInit();
			this.SuspendLayout();
			// 
			// dgdLogFile
			// 
			this.dgdLogFile.DataMember = "";
			this.dgdLogFile.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.dgdLogFile.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dgdLogFile.Location = new System.Drawing.Point(0, 46);
			this.dgdLogFile.Name = "dgdLogFile";
			this.dgdLogFile.Size = new System.Drawing.Size(768, 328);
			this.dgdLogFile.TabIndex = 1;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(32, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(368, 24);
			this.lblTitle.TabIndex = 80;
			this.lblTitle.Text = "Select a log file";
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(0, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(832, 48);
			this.picBackGround.TabIndex = 79;
			this.picBackGround.TabStop = false;
			// 
			// lblDesc
			// 
			this.lblDesc.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblDesc.Location = new System.Drawing.Point(120, 32);
			this.lblDesc.Name = "lblDesc";
			this.lblDesc.Size = new System.Drawing.Size(456, 16);
			this.lblDesc.TabIndex = 81;
			this.lblDesc.Text = "Press a button on file name";
			// 
			// PreviousLogs
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(768, 374);
			this.Controls.Add(this.lblDesc);
			this.Controls.Add(this.lblTitle);
			this.Controls.Add(this.picBackGround);
			this.Controls.Add(this.dgdLogFile);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PreviousLogs";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "PreviousLogs";
			this.Load += new System.EventHandler(this.PreviousLogs_Load);
			((System.ComponentModel.ISupportInitialize)(this.dgdLogFile)).EndInit();
			this.ResumeLayout(false);

		}
		/// <summary>
		/// Only the "FileNames" column counts; any other mapping name is ignored and the form stays
		/// open.
		/// </summary>
		public void DataGridButtonAction(string ColumnMappingName, string ColumnValueAtRow) 
		{
			if(ColumnMappingName=="FileNames")
			{
				_selectedLog = ColumnValueAtRow;
				this.Close();
			} 
		}

		private void PreviousLogs_Load(object sender, System.EventArgs e)
		{
			// The log folder is looked up relative to the executable's folder, not the current
			// working directory.
			string logPath = System.Windows.Forms.Application.StartupPath + @"\SentLog";
			if (!System.IO.Directory.Exists(logPath))
			{
				System.Windows.Forms.MessageBox.Show("There is no log file to select. Please start from the beginning!",System.Windows.Forms.Application.ProductName,System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Error);
				_selectedLog = "";
				this.Close();	
				return;
			}

			DataSet ds = new DataSet();

			try
			{

				DataTable dtLogFile = new DataTable("Logfile");

				dtLogFile.Columns.Add("FileNames");
				dtLogFile.Columns.Add("LastModified");
				dtLogFile.Columns.Add("Status");
				dtLogFile.Columns.Add("TotalEmails");
				dtLogFile.Columns.Add("SentEmails");
				dtLogFile.Columns.Add("Resumed");
				
				DataRow emailRow;
				char[] chr = new char[]{','};
				
				// Only files directly in the folder match, since GetFiles searches the top
				// directory by default.
				string[] strXMLFiles = System.IO.Directory.GetFiles(logPath,"*.xml");

				System.Collections.ArrayList xmlFiles = new System.Collections.ArrayList(strXMLFiles);

				// Reverses the order GetFiles returned, so the grid lists the files back to front.
				xmlFiles.Reverse();

				foreach(string strFile in xmlFiles)
				{
					System.IO.FileInfo fInfo = new System.IO.FileInfo(strFile);
					emailRow = dtLogFile.NewRow();

					emailRow[0] = fInfo.Name;
					emailRow[1] = fInfo.LastWriteTime;

					// For example, the text "A,10,8" fills Status with "A", TotalEmails with "10"
					// and SentEmails with "8", and leaves Resumed empty. Text with fewer than
					// three parts throws here, and the catch below then reports it and closes the
					// form.
					string[] statusString = clsEmailLogWriter.ReadStatusXML(logPath + @"\" + fInfo.Name).Split(chr);
					emailRow[2] = statusString[0];
					emailRow[3] = statusString[1];
					emailRow[4] = statusString[2];
					// Resumed is filled only when there are exactly five parts, and it takes the
					// fifth one; the fourth part is never shown.
					if(statusString.Length == 5)
						emailRow[5] = statusString[4];

					
					dtLogFile.Rows.Add(emailRow);
				}

				ds.Tables.Add(dtLogFile);

				//show value in grid
				this.dgdLogFile.SetDataBinding(ds,"Logfile");
				this.dgdLogFile.CaptionText = "Log Files";
			
				// The style's MappingName must equal the table name "Logfile", or the grid ignores
				// the style and its columns.
				this.dgdLogFile.TableStyles.Clear();
				System.Windows.Forms.DataGridTableStyle tableStyle = new System.Windows.Forms.DataGridTableStyle();
				tableStyle.MappingName = "Logfile";
				tableStyle.AlternatingBackColor = System.Drawing.Color.LightGray;
				tableStyle.RowHeaderWidth = 10;

				DrareRen.DataGridColumns.DataGridXPButtonColumn grdCol = new DrareRen.DataGridColumns.DataGridXPButtonColumn();
				grdCol.MappingName = "FileNames";
				grdCol.HeaderText = "File Name";
				grdCol.Width = 150;
				grdCol.NullText = string.Empty;
				tableStyle.GridColumnStyles.Add(grdCol);
            
				// The indexes 1 to 5 used below follow the order of the Add calls, so each block's
				// index must match the column it just added.
				tableStyle.GridColumnStyles.Add(new System.Windows.Forms.DataGridTextBoxColumn());
				tableStyle.GridColumnStyles[1].MappingName = "LastModified";
				tableStyle.GridColumnStyles[1].HeaderText = "Last Modified";
				tableStyle.GridColumnStyles[1].Width = 130;
				tableStyle.GridColumnStyles[1].NullText = string.Empty;
				tableStyle.GridColumnStyles[1].ReadOnly = true;
            
				tableStyle.GridColumnStyles.Add(new System.Windows.Forms.DataGridTextBoxColumn());
				tableStyle.GridColumnStyles[2].MappingName = "Status";
				tableStyle.GridColumnStyles[2].HeaderText = "Status";
				tableStyle.GridColumnStyles[2].Width = 100;
				tableStyle.GridColumnStyles[2].NullText = string.Empty;
				tableStyle.GridColumnStyles[2].ReadOnly = true;

				tableStyle.GridColumnStyles.Add(new System.Windows.Forms.DataGridTextBoxColumn());
				tableStyle.GridColumnStyles[3].MappingName = "TotalEmails";
				tableStyle.GridColumnStyles[3].HeaderText = "Total Emails";
				tableStyle.GridColumnStyles[3].Width = 100;
				tableStyle.GridColumnStyles[3].NullText = string.Empty;
				tableStyle.GridColumnStyles[3].ReadOnly = true;

				tableStyle.GridColumnStyles.Add(new System.Windows.Forms.DataGridTextBoxColumn());
				tableStyle.GridColumnStyles[4].MappingName = "SentEmails";
				tableStyle.GridColumnStyles[4].HeaderText = "Sent Emails";
				tableStyle.GridColumnStyles[4].Width = 100;
				tableStyle.GridColumnStyles[4].NullText = string.Empty;
				tableStyle.GridColumnStyles[4].ReadOnly = true;

				tableStyle.GridColumnStyles.Add(new System.Windows.Forms.DataGridTextBoxColumn());
				tableStyle.GridColumnStyles[5].MappingName = "Resumed";
				tableStyle.GridColumnStyles[5].HeaderText = "Resumed";
				tableStyle.GridColumnStyles[5].Width = 150;
				tableStyle.GridColumnStyles[5].NullText = string.Empty;
				tableStyle.GridColumnStyles[5].ReadOnly = true;

				this.dgdLogFile.TableStyles.Add(tableStyle);
			}
			catch(Exception x)
			{
				// The data set is disposed and the form closes, so SelectedLog stays null.
				System.Windows.Forms.MessageBox.Show("Errors on databinding! " + x.Message,System.Windows.Forms.Application.ProductName,System.Windows.Forms.MessageBoxButtons.OK,System.Windows.Forms.MessageBoxIcon.Error);
				ds.Dispose();
				this.Close();
				
			}
		}

		public string SelectedLog 
		{
			get
			{
				return _selectedLog;
			}   
		}
	}
}
