using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data ; 
using Microsoft.Win32;
using System.IO;

namespace MailMergePRO 
{
	/// <summary>
	/// Summary description for MailMergePROLog.
	/// </summary>
	public class MailMergePROLog : System.Windows.Forms.Form
	{
		protected System.Windows.Forms.PictureBox picBackGround;
		protected System.Windows.Forms.Label lblTitle;
		protected System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.DataGrid dgdErrorLog;
		private System.Windows.Forms.DataGridTableStyle dataGridTableStyle1;
		private static MailMergePROLog this_form;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public MailMergePROLog()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// One shared log form is reused; after Hide it can be shown again without being rebuilt.
		/// </summary>
		public static MailMergePROLog GetMailMergeLog
		{
			get
			{
				if(this_form == null)
				{
				this_form = new MailMergePROLog();
				}
				return this_form;
			}

		}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MailMergePROLog));
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblTitle = new System.Windows.Forms.Label();
			this.dgdErrorLog = new System.Windows.Forms.DataGrid();
			this.dataGridTableStyle1 = new System.Windows.Forms.DataGridTableStyle();
			this.btnOK = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.dgdErrorLog)).BeginInit();
			this.SuspendLayout();
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(-120, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(736, 48);
			this.picBackGround.TabIndex = 78;
			this.picBackGround.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(0, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(368, 24);
			this.lblTitle.TabIndex = 79;
			this.lblTitle.Text = "Error Log";
			// 
			// dgdErrorLog
			// 
			this.dgdErrorLog.DataMember = "";
			this.dgdErrorLog.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dgdErrorLog.Location = new System.Drawing.Point(0, 48);
			this.dgdErrorLog.Name = "dgdErrorLog";
			this.dgdErrorLog.PreferredColumnWidth = 120;
			this.dgdErrorLog.Size = new System.Drawing.Size(512, 312);
			this.dgdErrorLog.TabIndex = 80;
			this.dgdErrorLog.TableStyles.AddRange(new System.Windows.Forms.DataGridTableStyle[] {
																									 this.dataGridTableStyle1});
			// 
			// dataGridTableStyle1
			// 
			this.dataGridTableStyle1.DataGrid = this.dgdErrorLog;
			this.dataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dataGridTableStyle1.MappingName = "";
			this.dataGridTableStyle1.PreferredColumnWidth = 200;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(416, 376);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 81;
			this.btnOK.Text = "&OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// MailMergePROLog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(512, 405);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.btnOK,
																		  this.dgdErrorLog,
																		  this.lblTitle,
																		  this.picBackGround});
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "MailMergePROLog";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "CYVETO Email Merge PRO! - Error Log";
			this.Load += new System.EventHandler(this.MailMergePROLog_Load);
			((System.ComponentModel.ISupportInitialize)(this.dgdErrorLog)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		//This function reads the log xml and shows the errors in the datagrid via an xml dataset
		private bool bindXml()
		{
			//Check if there are errors to display
			bool result = true;

			//Read the xml into a dataset
			FileStream ErrFs = new FileStream(System.Windows.Forms.Application.StartupPath + clsMailMergeFunctions.ERRORLOGPATH, FileMode.Open, FileAccess.Read);
			StreamReader ErrTr = new StreamReader(ErrFs);
			DataSet myDataSet = new DataSet("ErrorLog");
			// The file must exist: opening the stream throws before the try below if the error log
			// is missing. A log that is not valid XML throws too, after the file is closed.
			try
			{
				myDataSet.ReadXml(ErrTr);
			}
			finally
			{
				ErrFs.Close();
			}

			//Try connecting the Datagrid to the xml dataset
			try
			{
				// A log with no error elements gives a DataSet with no tables, so Tables[0] throws
				// and lands in the catch.
				DataView myDataView = new DataView(myDataSet.Tables[0]);
				dgdErrorLog.DataSource = myDataView;
			}
			catch
			{
				//If this produces an error, then no errors exist
				// The empty set is still bound: under Mono a grid with no data source throws when it
				// loses the focus.
				dgdErrorLog.DataSource = myDataSet;
				System.Windows.Forms.MessageBox.Show("There are no errors in the log", "CYVETO Email Merge PRO!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
				result = false;
			}
			return result;
		}

		//When the form is loaded
		private void MailMergePROLog_Load(object sender, System.EventArgs e)
		{
			// The return value is not used; the message box in bindXml already tells the user when
			// there is nothing to show.
			bindXml();
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// Hide rather than Close, so the shared instance held by GetMailMergeLog stays usable.
			Hide();
		}
	}
}
