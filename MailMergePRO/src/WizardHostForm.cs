/*
 * Hosts a multi-page mail-merge wizard as MDI child forms inside one window, with shared Back,
 * Next, Finish and Cancel buttons in a bottom panel. The Load handler reads settings, then creates
 * the pages in a fixed order and parents them to this form. From then on intCurrentPage indexes
 * aylPages, and the navigation methods hide one page and show another. A page can refuse to be
 * left by returning false from AboutToHide, and AboutToShow prepares the incoming page; both are
 * told whether the move counts as forward. SetButtonStates rebuilds the button states from
 * intCurrentPage, and StoreData and GetData keep a name-keyed table shared through this form.
 */
namespace MailMergePRO
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.Windows.Forms;
    using System.Data;
    using System.Data.SqlClient;
    using System.Data.OleDb;
    using System.IO;
    using System.Security;

	/// <summary>
	/// Summary description for WizardHostForm.
	/// </summary>
	public class WizardHostForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MainMenu mnuMain;
		private System.Windows.Forms.MenuItem mnuFile;
		private System.Windows.Forms.MenuItem mnuFileExit;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button btnBack;
		private System.Windows.Forms.Button btnFinish;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.MenuItem mnuTools;
		private System.Windows.Forms.MenuItem mnuHelp;
		private System.Windows.Forms.MenuItem menuItem6;
		/// <summary>
		/// Name-keyed values shared through the host; created in the constructor, so StoreData and
		/// GetData must not run before it.
		/// </summary>
		private Hashtable htbDataStorage;
		/// <summary>
		/// Wizard pages in display order; their positions are compared against
		/// MailMergeData.iWizardPage values cast to int throughout this class.
		/// </summary>
		private System.Collections.ArrayList aylPages;
		private System.Windows.Forms.OpenFileDialog dlgOpen;
		private System.Windows.Forms.SaveFileDialog dlgSave;
		private System.Windows.Forms.MenuItem menuItem1;
		/// <summary>
		/// Index into aylPages of the page treated as current; the Load handler sets it to 0.
		/// </summary>
		private int intCurrentPage;
		private System.Windows.Forms.Label lblVersion;
        private System.Windows.Forms.LinkLabel lnkCheckForUpdate;
		private System.Windows.Forms.MenuItem mnuHelpAbout;
        private System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.MenuItem menuLog;
        public System.Windows.Forms.Label lblRegistered;
        /// <summary>
        /// Set by Cancel on the last page so that the Closing handler and the Exit menu skip the
        /// exit question.
        /// </summary>
        private bool closeImmediate;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.Windows.Forms.MenuItem mnuHelpCYVETOKnowledgeBase;
        
		[STAThread]
		static void Main() 
		{
			Application.Run(new WizardHostForm());
		}

		public void StoreData(string Name, object Data)
		{
			// Replaces an existing entry: when Name is present it is removed, and the recursive
			// call then finds it absent and adds Data, so the recursion never goes deeper than one
			// level. A null Name makes the Hashtable throw.
			if (htbDataStorage.ContainsKey(Name) == false)
				htbDataStorage.Add(Name, Data);
			else
			{
				htbDataStorage.Remove(Name);
				StoreData(Name, Data);
			}
		}

		public object GetData(string Name)
		{
			// The Hashtable indexer returns null for an unknown Name instead of throwing, so
			// callers see null for anything never stored.
			return htbDataStorage[Name];
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public WizardHostForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// The pages are only added in the Load handler, so aylPages stays empty until the form
			// loads.
			htbDataStorage = new Hashtable();
			aylPages = new ArrayList();
			closeImmediate = false;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.mnuMain = new System.Windows.Forms.MainMenu();
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.mnuTools = new System.Windows.Forms.MenuItem();
			this.menuLog = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.menuItem3 = new System.Windows.Forms.MenuItem();
			this.mnuHelp = new System.Windows.Forms.MenuItem();
			this.mnuHelpCYVETOKnowledgeBase = new System.Windows.Forms.MenuItem();
			this.menuItem6 = new System.Windows.Forms.MenuItem();
			this.mnuHelpAbout = new System.Windows.Forms.MenuItem();
			this.panel1 = new System.Windows.Forms.Panel();
			this.lblRegistered = new System.Windows.Forms.Label();
			this.lnkCheckForUpdate = new System.Windows.Forms.LinkLabel();
			this.btnNext = new System.Windows.Forms.Button();
			this.btnBack = new System.Windows.Forms.Button();
			this.lblVersion = new System.Windows.Forms.Label();
			this.btnFinish = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.dlgOpen = new System.Windows.Forms.OpenFileDialog();
			this.dlgSave = new System.Windows.Forms.SaveFileDialog();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// mnuMain
			// 
			this.mnuMain.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuFile,
																					this.mnuTools,
																					this.mnuHelp});
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.menuItem1,
																					this.mnuFileExit});
			this.mnuFile.Text = "File";
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 0;
			this.menuItem1.Text = "-";
			// 
			// mnuFileExit
			// 
			this.mnuFileExit.Index = 1;
			this.mnuFileExit.Text = "Exit";
			this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
			// 
			// mnuTools
			// 
			this.mnuTools.Index = 1;
			this.mnuTools.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					 this.menuLog});
			this.mnuTools.Text = "Tools";
			// 
			// menuLog
			// 
			this.menuLog.Index = 0;
			this.menuLog.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.menuItem2,
																					this.menuItem3});
			this.menuLog.Text = "Log";
			// 
			// menuItem2
			// 
			this.menuItem2.Index = 0;
			this.menuItem2.Text = "Sent Email Log";
			this.menuItem2.Click += new System.EventHandler(this.menuItem2_Click);
			// 
			// menuItem3
			// 
			this.menuItem3.Index = 1;
			this.menuItem3.Text = "Error Log";
			this.menuItem3.Click += new System.EventHandler(this.menuItem3_Click);
			// 
			// mnuHelp
			// 
			this.mnuHelp.Index = 2;
			this.mnuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuHelpCYVETOKnowledgeBase,
																					this.menuItem6,
																					this.mnuHelpAbout});
			this.mnuHelp.Text = "Help";
			// 
			// mnuHelpCYVETOKnowledgeBase
			// 
			this.mnuHelpCYVETOKnowledgeBase.Index = 0;
			this.mnuHelpCYVETOKnowledgeBase.Text = "CYVETO Knowledge Base";
			this.mnuHelpCYVETOKnowledgeBase.Click += new System.EventHandler(this.mnuHelpCYVETOKnowledgeBase_Click);
			// 
			// menuItem6
			// 
			this.menuItem6.Index = 1;
			this.menuItem6.Text = "-";
			// 
			// mnuHelpAbout
			// 
			this.mnuHelpAbout.Index = 2;
			this.mnuHelpAbout.Text = "About CYVETO Email Merge PRO!";
			this.mnuHelpAbout.Click += new System.EventHandler(this.mnuHelpAbout_Click);
			// 
			// panel1
			// 
			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.lblRegistered,
																				 this.lnkCheckForUpdate,
																				 this.btnNext,
																				 this.btnBack,
																				 this.lblVersion,
																				 this.btnFinish,
																				 this.btnCancel});
			this.panel1.Location = new System.Drawing.Point(0, 398);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(670, 47);
			this.panel1.TabIndex = 1;
			// 
			// lblRegistered
			// 
			this.lblRegistered.Location = new System.Drawing.Point(96, 8);
			this.lblRegistered.Name = "lblRegistered";
			this.lblRegistered.Size = new System.Drawing.Size(240, 16);
			this.lblRegistered.TabIndex = 12;
			// 
			// lnkCheckForUpdate
			// 
			this.lnkCheckForUpdate.Location = new System.Drawing.Point(8, 24);
			this.lnkCheckForUpdate.Name = "lnkCheckForUpdate";
			this.lnkCheckForUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lnkCheckForUpdate.Size = new System.Drawing.Size(100, 16);
			this.lnkCheckForUpdate.TabIndex = 11;
			this.lnkCheckForUpdate.TabStop = true;
			this.lnkCheckForUpdate.Text = "Check for Update";
			this.lnkCheckForUpdate.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkCheckForUpdate_LinkClicked);
			// 
			// btnNext
			// 
			this.btnNext.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnNext.Location = new System.Drawing.Point(426, 15);
			this.btnNext.Name = "btnNext";
			this.btnNext.Size = new System.Drawing.Size(72, 23);
			this.btnNext.TabIndex = 10;
			this.btnNext.Text = "Next >";
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// 
			// btnBack
			// 
			this.btnBack.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnBack.Location = new System.Drawing.Point(344, 15);
			this.btnBack.Name = "btnBack";
			this.btnBack.Size = new System.Drawing.Size(72, 23);
			this.btnBack.TabIndex = 7;
			this.btnBack.Text = "< Back";
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			// 
			// lblVersion
			// 
			this.lblVersion.Location = new System.Drawing.Point(8, 8);
			this.lblVersion.Name = "lblVersion";
			this.lblVersion.Size = new System.Drawing.Size(88, 16);
			this.lblVersion.TabIndex = 8;
			this.lblVersion.Text = "Version";
			// 
			// btnFinish
			// 
			this.btnFinish.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnFinish.Location = new System.Drawing.Point(508, 15);
			this.btnFinish.Name = "btnFinish";
			this.btnFinish.Size = new System.Drawing.Size(72, 23);
			this.btnFinish.TabIndex = 5;
			this.btnFinish.Text = "Finish";
			this.btnFinish.Click += new System.EventHandler(this.btnFinish_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(590, 15);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(72, 23);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// dlgSave
			// 
			this.dlgSave.FileName = "doc1";
			// 
			// WizardHostForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(670, 443);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panel1});
			this.IsMdiContainer = true;
			this.Menu = this.mnuMain;
			this.Name = "WizardHostForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "CYVETO Email Merge PRO!";
			this.Resize += new System.EventHandler(this.WizardHostForm_Resize);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.WizardHostForm_Closing);
			this.Load += new System.EventHandler(this.WizardHostForm_Load);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void mnuFileExit_Click(object sender, System.EventArgs e)
		{
			// With closeImmediate set the menu does nothing. Otherwise a Yes answer calls Close,
			// which still raises the Closing handler below.
			if (closeImmediate == false)
				if (MessageBox.Show(this, "Do you want to exit CYVETO Email Merge PRO!?", "CYVETO Email Merge PRO!" , MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
					this.Close();
		}

		private void WizardHostForm_Load(object sender, System.EventArgs e)
		{
            lblVersion.Text = "Version 6.02";
            // The pages read their settings through clsSettings.GetHashValue.
            clsSettings.loadSettingsIntoHash(Application.StartupPath + clsMailMergeFunctions.SETTINGSXMLFILEPATH);

			// The order of adding sets each page's index, so the MailMergeData.iWizardPage values
			// depend on it.
			aylPages.Add(new MailMergeStep1());
            aylPages.Add(new MailMergeStep2());
            aylPages.Add(new MailMergeStep3());
            aylPages.Add(new MailMergeStep4());
            aylPages.Add(new MailMergeStep5());
            aylPages.Add(new MailMergeProcess());
            aylPages.Add(new MailMergeFinish());

            // Start on the first page; SetButtonStates below reads this index.
            this.intCurrentPage = 0;

            // Pages become MDI children of this form, which IsMdiContainer allows; this has to
            // happen before Show so each page opens inside the host.
            foreach (BaseWizardForm childForm in this.aylPages) 
				childForm.MdiParent = this;

			// Called by hand so every page is sized before the first one is shown.
			this.WizardHostForm_Resize(sender, e);
			SetButtonStates();
            ((BaseWizardForm)aylPages[0]).Show();
		}

		internal void GotoNextPage()
		{
            // Leaving the Process page disables Finish first, whether or not that page then agrees
            // to hide.
            if (intCurrentPage == (int)MailMergeData.iWizardPage.Process)
            {
                btnFinish.Enabled = false;
            }

			if (intCurrentPage < (this.aylPages.Count-1)) 
            {
				// If AboutToHide(true) returns false, neither the index nor the visible page
				// changes.
				if (((BaseWizardForm)aylPages[intCurrentPage]).AboutToHide(true)) 
				{
					((BaseWizardForm)aylPages[intCurrentPage]).Hide();
					((BaseWizardForm)aylPages[++intCurrentPage]).AboutToShow(true);
					((BaseWizardForm)aylPages[intCurrentPage]).Show();
				}
			} 
			else
				throw new ArgumentOutOfRangeException("intCurrentPage", intCurrentPage++, "You have tried to go past the last page.");

			// Cancel reads Close on the last page, where btnCancel_Click closes without asking.
			if (intCurrentPage == this.aylPages.Count-1)
				this.btnCancel.Text = "Close";
			else
				this.btnCancel.Text = "Cancel";
		}

		internal void GotoPreviousPage()
		{
			if (intCurrentPage > 0)
            {
                bool isPrevPossible = true;
                // The page at the Wizard index is left without calling AboutToHide, so it cannot
                // refuse a move back; every other page can.
                if (this.intCurrentPage != (int)MailMergeData.iWizardPage.Wizard)
                {
                    isPrevPossible = ((BaseWizardForm)aylPages[intCurrentPage]).AboutToHide(false);
                }
				if (isPrevPossible)
				{
					((BaseWizardForm)aylPages[intCurrentPage]).Hide();
					((BaseWizardForm)aylPages[--intCurrentPage]).AboutToShow(false);
					((BaseWizardForm)aylPages[intCurrentPage]).Show();
				}
			} 
			else
			{
				// btnBack_Click checks the index first, so this is reached only when other code
				// calls at page 0.
				throw new ArgumentOutOfRangeException("intCurrentpage", - 1, "You have tried to move before the first page.");
			}

			if (intCurrentPage == aylPages.Count-1)
				this.btnCancel.Text = "Close";
			else
				this.btnCancel.Text = "Cancel";
		}

		internal void GotoPageNumber(int Number)
		{
			// The target is checked before the current page is asked. AboutToShow gets true even
			// when Number is lower, so the target is prepared as if the move were forward.
			// Cancel's text and the button states are left to the caller.
			if (Number >= 0 && Number < this.aylPages.Count)
            {
				if (((BaseWizardForm)aylPages[intCurrentPage]).AboutToHide(true))
                {
					((BaseWizardForm)aylPages[intCurrentPage]).Hide();
				    ((BaseWizardForm)aylPages[Number]).AboutToShow(true);
					((BaseWizardForm)aylPages[Number]).Show();
					// The index changes only after the old page agreed to hide and the new one is
					// shown.
					intCurrentPage = Number;
				}
			}
			else
            {
				throw new ArgumentOutOfRangeException("intCurrentPage", Number, "You have tried to move to a non-existant page.");
			}
		}

		private void WizardHostForm_Resize(object sender, System.EventArgs e)
		{
			// Every page, shown or hidden, is fitted to the host's outer size less fixed margins
			// and pinned to the top-left corner; for example, a host 700 wide and 500 high gives
			// pages 688 by 406.
			foreach (BaseWizardForm f in this.aylPages)
			{
				f.Width = this.Width - 12;
				f.Height = this.Height - 94;
				f.Top = 0;
				f.Left = 0;
			}
		}

		public void EnableNavigationButton(string ButtonName, bool State)
		{
			// Matching is exact and case-sensitive, and an unknown name changes nothing. The next
			// SetButtonStates call overwrites what is set here.
			switch (ButtonName)
			{
				case "Back":
					this.btnBack.Enabled = State;
					break;
				case "Next":
					this.btnNext.Enabled = State;
					break;
				case "Finish":
					this.btnFinish.Enabled = State;
					break;
				case "Cancel":
					this.btnCancel.Enabled = State;
					break;
			}
		}
        private void btnBack_Click(object sender, System.EventArgs e)
        {
            // The guard keeps GotoPreviousPage from throwing at page 0. Button states are rebuilt
            // even when the page refused or nothing moved.
            if (intCurrentPage > 0)
            {
                GotoPreviousPage();
            }

            SetButtonStates();
        }

        private void btnNext_Click(object sender, System.EventArgs e)
        {
            // The guard keeps GotoNextPage from throwing on the last page.
            if (intCurrentPage < aylPages.Count - 1)
            {
                this.GotoNextPage();
            }

            this.SetButtonStates();
        }

		private void SetButtonStates()
		{
			// Start from everything enabled except Finish, then apply the rules by index, where
			// later rules win. With the seven pages added at load: index 0 disables Back and shows
			// the update link, index 6 disables Next, and index 5 disables Next and keeps Finish
			// off. The Finish index disables Back and enables Finish.
			this.btnCancel.Enabled = true;
			this.btnFinish.Enabled = false;
			this.btnNext.Enabled = true;
			this.btnBack.Enabled = true;
            lnkCheckForUpdate.Visible = false;
		
			if (this.intCurrentPage == 0) 
			{
				this.btnBack.Enabled = false;
                lnkCheckForUpdate.Visible = true;
			} 

			if (this.intCurrentPage == aylPages.Count-1) 
			{
				this.btnNext.Enabled = false;
			} 

			if (this.intCurrentPage == aylPages.Count-2) 
			{
				this.btnNext.Enabled = false;
				this.btnFinish.Enabled = false;
			} 

            if (this.intCurrentPage == (int)MailMergeData.iWizardPage.Finish)
            {
                this.btnBack.Enabled = false;
                this.btnFinish.Enabled = true;
            }
		}


		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// On the last page closeImmediate stops the Closing handler from asking; on any other
			// page Close asks first and may be cancelled.
			if (this.intCurrentPage == this.aylPages.Count - 1)
            {
                closeImmediate = true;
            }

			this.Close();
		}

		private void btnFinish_Click(object sender, System.EventArgs e)
		{
			// Whether a question appears depends on the Closing handler's checks of closeImmediate
			// and intCurrentPage.
			this.Close();
		}

		private void mnuFileOpenReport_Click(object sender, System.EventArgs e)
		{
			// XML comes first in the filter, so it is the default; only an OK result reads and
			// shows the file.
			this.dlgOpen.Filter = "Xml files (*.xml)|*.xml|Text files (*.txt)|*.txt|All Files(*.*)|*.*";
			DialogResult result;

			result = dlgOpen.ShowDialog(this);

			if (result == DialogResult.OK)
				this.ReadAFileAndShow(dlgOpen.FileName);
		}

		internal void ReadAFileAndShow(string FileName)
		{
			// The file is stored first. The jump to the Load page then skips AboutToHide, so the
			// current page cannot refuse it. Back is enabled by hand because SetButtonStates is
			// not called.
			this.ReadAFile(FileName);
			
			((BaseWizardForm)aylPages[intCurrentPage]).Hide();
			intCurrentPage = (int)MailMergeData.iWizardPage.Load;
			((BaseWizardForm)aylPages[intCurrentPage]).AboutToShow(true);
			((BaseWizardForm)aylPages[intCurrentPage]).Show();
            btnBack.Enabled = true;
		}

		internal void ReadAFile(string FileName)
		{
			// The whole file is read as one string. File.Open throws on a missing file before
			// anything is stored.
			System.IO.StreamReader reader = new System.IO.StreamReader(System.IO.File.Open(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read));
			string r = reader.ReadToEnd();
			reader.Close();
			this.StoreData("Environment", r);
		}

		private void mnuFileSaveReport_Click(object sender, System.EventArgs e)
		{
			this.dlgSave.DefaultExt = ".xml";
			
			DialogResult result;

			result = dlgSave.ShowDialog(this);

			if (result == DialogResult.OK)
			{
				System.IO.FileStream fs = new System.IO.FileStream(dlgSave.FileName, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write);
				// OpenOrCreate keeps old content, so SetLength(0) truncates an existing file;
				// without it a shorter text would leave old bytes at the end.
				fs.SetLength(0);
				System.IO.StreamWriter sw = new System.IO.StreamWriter(fs);
				// Convert.ToString turns a missing Environment entry (null) into an empty string,
				// so an empty file is written.
				sw.Write(Convert.ToString(this.GetData("Environment")));
				// Flushed, not closed: closing the writer would close fs before the lines below.
				sw.Flush();

				fs.Flush();
				fs.Close();
			}
		}

		private void mnuHelpStandards_Click(object sender, System.EventArgs e)
		{
			System.Diagnostics.Process.Start("http://www.vendor.example/Standards");

		}

		private void WizardHostForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// The question is skipped when closeImmediate is set or the last page is shown. Any
			// answer but Yes cancels closing, and this covers every way the form closes, including
			// the title bar.
			if (closeImmediate == false)
                if (intCurrentPage != this.aylPages.Count - 1)
				    if (MessageBox.Show(this, "Do you want to exit CYVETO Email Merge PRO!?", "CYVETO Email Merge PRO!"  , MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
					    e.Cancel = true;
		}

        private void mnuHelpCYVETOKnowledgeBase_Click(object sender, System.EventArgs e)
        {
			// Opened in the browser by name, as the other web links are: Mono's shell execute starts
			// no handler for a bare URL.
			System.Diagnostics.Process.Start("IExplore", "http://www.vendor.example/kb");
        }

        private void mnuHelpAbout_Click(object sender, System.EventArgs e)
        {
            // The registration object is built with the enum's default value and fixed product
            // strings, and is used only to show the about box.
            CYVETO.Registration2002.Registration registration = new CYVETO.Registration2002.Registration(default(CYVETO.Registration2002.enumRegisterType), 10, "CYVETO Email Merge PRO!", "6.02", "", "http://www.vendor.example/EmailMergePRO/", "http://www.vendor.example/EmailMergePRO/");
            registration.ShowAbout();
        }

        public void gotoStep1(object sender, System.EventArgs e)
        {
            // The index is reset to the first page even if the Finish page vetoes hiding, so
            // intCurrentPage and the visible page can differ.
            if ( ((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Finish]).AboutToHide(true) )
			{
				((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Finish]).Hide();
                ((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Wizard]).AboutToShow(true);
                ((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Wizard]).Show();
			}
            // The index is set whether or not the page moved.
            intCurrentPage=(int)MailMergeData.iWizardPage.Wizard;
            // Next and Finish are set here, but SetButtonStates below rebuilds both, so its rules
            // decide their final state.
            btnNext.Enabled = true;
            btnFinish.Enabled = false;
            // Cancel and the update link come back with step 1's usual states.
            SetButtonStates();
        }

        public void gotoFinish()
        {
            // Acts like Next: one forward step that the page can refuse, then a rebuild of the
            // buttons. On the last page it only rebuilds them.
            if (this.intCurrentPage < (this.aylPages.Count - 1))
            {
                this.GotoNextPage();
            }

            this.SetButtonStates();
        }

        public void gotoStepFinish(object sender, System.EventArgs e)
        {
            ((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Process]).Hide();
			((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Finish]).AboutToShow(true);
			((BaseWizardForm)aylPages[(int)MailMergeData.iWizardPage.Finish]).Show();
            // The move from Process to Finish skips AboutToHide, whatever intCurrentPage was
            // before. The buttons are then locked so that only Finish is usable.
            intCurrentPage = (int)MailMergeData.iWizardPage.Finish;
            btnNext.Enabled = false;
            btnBack.Enabled = false;
            btnFinish.Enabled = true;
            btnCancel.Enabled = false;

        }

        private void mnuOptions_Click(object sender, System.EventArgs e)
        {
            // GetMailMergeSettings is a property that returns the settings dialog; ShowDialog
            // blocks until the dialog is closed.
            MailMergeSettings settings = MailMergeSettings.GetMailMergeSettings;
            settings.ShowDialog();
        }

        private void menuItem3_Click(object sender, System.EventArgs e)
        {
            // Any error while getting or showing the log is reported in a message box, so the menu
            // click does not raise.
            try
            {
                MailMergePROLog log = MailMergePROLog.GetMailMergeLog;
                log.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void menuItem2_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Opens the SentLog folder under the program folder in Windows Explorer, and a
                // start failure is reported in a message box.
                System.Diagnostics.Process.Start("explorer.exe", System.IO.Path.Combine(Application.StartupPath, "SentLog"));
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "CYVETO Email Merge PRO!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void lnkCheckForUpdate_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            // Starts an executable in the program folder. Unlike the log menu items, a start
            // failure here is not caught.
            System.Diagnostics.Process.Start(Application.StartupPath + "\\wiseupdt.exe");
        }
    }
}
