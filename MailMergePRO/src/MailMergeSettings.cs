/*
 * A settings dialog that keeps a list of sender email addresses in an XML file under the
 * application's startup folder and shows them in a list box. Callers get one shared instance
 * through GetMailMergeSettings and set sXMLEmailPath before showing it. Load reads the file
 * through clsSettings.ReadEmailFromXML and binds the result to the list. Add checks the typed
 * text, appends it through AddNew and reloads the list. Remove asks for confirmation, deletes the
 * entry through RemoveXML and reloads. Close only hides the form.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml;

namespace MailMergePRO
{
	/// <summary>
	/// Summary description for MailMergeSettings.
	/// </summary>
	public class MailMergeSettings : System.Windows.Forms.Form
	{
        /// <summary>
        /// Every load, add and remove joins this to Application.StartupPath; if it is left null,
        /// the concatenation gives the startup folder itself.
        /// </summary>
        private string m_sXMLEmailPath;


        #region properties
        public string sXMLEmailPath
        {
            get
            {
                return m_sXMLEmailPath;
            }
            set{
                m_sXMLEmailPath =value ;
            }
        }
        #endregion 


	
        #region form variables
        protected System.Windows.Forms.Button btnCancel;
        protected System.Windows.Forms.PictureBox picBackGround;
        protected System.Windows.Forms.Label lblTitle;
        private System.Windows.Forms.TabControl tabSettings;
        private System.Windows.Forms.TabPage tbpgFrom;
        private System.Windows.Forms.GroupBox grpBxEmailFrom;
        private System.Windows.Forms.TextBox txtFrom;
        protected System.Windows.Forms.Button btnRemove;
        protected System.Windows.Forms.Button btnNew;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ListBox lstFrom;
        private System.Windows.Forms.Label label2;
        #endregion
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// The constructor is public, so a caller can still build a separate form beside the shared
		/// one from GetMailMergeSettings.
		/// </summary>
		public MailMergeSettings()
		{
			
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		/// <summary>
		/// Returns one shared instance, created on first use; callers that show it again get the
		/// same form with its current list. Because Close hides rather than disposes, the instance
		/// stays usable.
		/// </summary>
		public static MailMergeSettings GetMailMergeSettings
		{
			get
			{
				if (this_form == null) 
				{
					this_form = new MailMergeSettings();
				}
				return this_form;

			}
	    }
		/// <summary>
		/// Static, so the one form outlives each caller that fetched it.
		/// </summary>
		private static MailMergeSettings this_form;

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
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MailMergeSettings));
            this.btnCancel = new System.Windows.Forms.Button();
            this.picBackGround = new System.Windows.Forms.PictureBox();
            this.lblTitle = new System.Windows.Forms.Label();
            this.tabSettings = new System.Windows.Forms.TabControl();
            this.tbpgFrom = new System.Windows.Forms.TabPage();
            this.grpBxEmailFrom = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.txtFrom = new System.Windows.Forms.TextBox();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnNew = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.lstFrom = new System.Windows.Forms.ListBox();
            this.tabSettings.SuspendLayout();
            this.tbpgFrom.SuspendLayout();
            this.grpBxEmailFrom.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnCancel.Location = new System.Drawing.Point(392, 376);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.TabIndex = 75;
            this.btnCancel.Text = "&Close";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // picBackGround
            // 
            this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                | System.Windows.Forms.AnchorStyles.Right) 
                | System.Windows.Forms.AnchorStyles.Bottom)));
            this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.picBackGround.Location = new System.Drawing.Point(0, 0);
            this.picBackGround.Name = "picBackGround";
            this.picBackGround.Size = new System.Drawing.Size(736, 48);
            this.picBackGround.TabIndex = 77;
            this.picBackGround.TabStop = false;
            // 
            // lblTitle
            // 
            this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblTitle.Location = new System.Drawing.Point(8, 8);
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.Size = new System.Drawing.Size(368, 24);
            this.lblTitle.TabIndex = 78;
            this.lblTitle.Text = "Options";
            // 
            // tabSettings
            // 
            this.tabSettings.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                      this.tbpgFrom});
            this.tabSettings.Location = new System.Drawing.Point(0, 48);
            this.tabSettings.Name = "tabSettings";
            this.tabSettings.SelectedIndex = 0;
            this.tabSettings.Size = new System.Drawing.Size(512, 320);
            this.tabSettings.TabIndex = 79;
            // 
            // tbpgFrom
            // 
            this.tbpgFrom.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                   this.grpBxEmailFrom});
            this.tbpgFrom.Location = new System.Drawing.Point(4, 22);
            this.tbpgFrom.Name = "tbpgFrom";
            this.tbpgFrom.Size = new System.Drawing.Size(504, 294);
            this.tbpgFrom.TabIndex = 0;
            this.tbpgFrom.Text = "Email From";
            this.tbpgFrom.Click += new System.EventHandler(this.tbpgFrom_Click);
            // 
            // grpBxEmailFrom
            // 
            this.grpBxEmailFrom.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                         this.label2,
                                                                                         this.txtFrom,
                                                                                         this.btnRemove,
                                                                                         this.btnNew,
                                                                                         this.label1,
                                                                                         this.lstFrom});
            this.grpBxEmailFrom.Location = new System.Drawing.Point(4, 2);
            this.grpBxEmailFrom.Name = "grpBxEmailFrom";
            this.grpBxEmailFrom.Size = new System.Drawing.Size(493, 287);
            this.grpBxEmailFrom.TabIndex = 80;
            this.grpBxEmailFrom.TabStop = false;
            this.grpBxEmailFrom.Text = "Email From";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(64, 48);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(416, 24);
            this.label2.TabIndex = 85;
            this.label2.Text = "Remove email address from the list: select email address you wich to remove and th" +
                "en click \'Remove\'.";
            // 
            // txtFrom
            // 
            this.txtFrom.Location = new System.Drawing.Point(64, 80);
            this.txtFrom.Name = "txtFrom";
            this.txtFrom.Size = new System.Drawing.Size(280, 20);
            this.txtFrom.TabIndex = 0;
            this.txtFrom.Text = "";
            // 
            // btnRemove
            // 
            this.btnRemove.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRemove.Location = new System.Drawing.Point(356, 119);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.TabIndex = 3;
            this.btnRemove.Text = "&Remove";
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnNew
            // 
            this.btnNew.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnNew.Location = new System.Drawing.Point(356, 87);
            this.btnNew.Name = "btnNew";
            this.btnNew.TabIndex = 1;
            this.btnNew.Text = "&Add...";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(63, 24);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(369, 16);
            this.label1.TabIndex = 81;
            this.label1.Text = "Add email address into the list: enter email address and then click \'Add\'.";
            // 
            // lstFrom
            // 
            this.lstFrom.Location = new System.Drawing.Point(63, 104);
            this.lstFrom.Name = "lstFrom";
            this.lstFrom.Size = new System.Drawing.Size(281, 160);
            this.lstFrom.TabIndex = 2;
            // 
            // MailMergeSettings
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(514, 407);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.tabSettings,
                                                                          this.lblTitle,
                                                                          this.picBackGround,
                                                                          this.btnCancel});
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MailMergeSettings";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Email Merge - Settings";
            this.Load += new System.EventHandler(this.MailMergeSettings_Load);
            this.tabSettings.ResumeLayout(false);
            this.tbpgFrom.ResumeLayout(false);
            this.grpBxEmailFrom.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // Hides instead of closing so the shared instance from GetMailMergeSettings is not
            // disposed and can be shown again.
            this.Hide();
        }

		#region SenderList Management Functions

  		private void GetEmailAddressXMLForDDL()
		{
			// sXMLEmailPath is appended to the startup path without a separator, so it must begin
			// with a backslash, for example "\Emails.xml".
			ArrayList EmailAddressList = clsSettings.ReadEmailFromXML(Application.StartupPath+sXMLEmailPath);
			// With no ValueMember set, SelectedValue is the bound entry itself, and
			// btnRemove_Click passes that to RemoveXML; assigning a fresh list replaces what is
			// shown.
			lstFrom.DataSource = EmailAddressList;
		}

        private void MailMergeSettings_Load(object sender, System.EventArgs e)
        {
            
            // Load runs only before the first showing, so a hidden shared form shown again does
            // not reread the file; only Add and Remove refresh it.
            GetEmailAddressXMLForDDL();
        
        }

        #region XML Functions
      /// <summary>
      /// Appends one element named AttributePath under the root whose text is strValue, unless a
      /// child with matching text already exists. Returns true only when a new element was added;
      /// the file is saved in both cases.
      /// </summary>
      private bool AddNew( string AttributePath, string strValue )
		{
      bool bAdded = false;

			// Whitespace is dropped so that indentation does not become text nodes, which would
			// break the FirstChild/NextSibling walk below. A null XmlResolver keeps external
			// resources such as DTDs from being fetched.
			XmlTextReader r = new XmlTextReader(Application.StartupPath + sXMLEmailPath); 
			r.WhitespaceHandling =  WhitespaceHandling.None; 
			r.XmlResolver = null;

			XmlDocument doc = new XmlDocument();
			doc.Load(r); 
			// The reader is closed before Save so the same file can be written.
			r.Close();
			
			// strValue is split on "/", so an address with no slash gives one segment and the loop
			// runs once against the root's children.
			string[] nodeElements = strValue.Split("/".ToCharArray());

			// Skips the first node, expecting it to be the XML declaration, so the root element is
			// its next sibling; a file without a declaration would start the search one level off.
			XmlNode docNode = doc.FirstChild;
			docNode = docNode.NextSibling;

			XmlNode parentNode;
			// Each pass goes one level deeper: parentNode is the current level and docNode scans
			// its children for the segment.
			for(int j = 0; j<=nodeElements.Length-1; j++)
			{
				parentNode = docNode;
				docNode = docNode.FirstChild;
				while(docNode !=null && docNode.InnerText.ToLower() != nodeElements[j].ToLower())
				{
					docNode = docNode.NextSibling;
				}

				if(docNode == null)
				{
					XmlElement newDocumentElement = doc.CreateElement(AttributePath);
					parentNode.AppendChild(newDocumentElement);
					docNode = parentNode.LastChild;
          bAdded = true;
				}
        else
        {
          MessageBox.Show("The email you have just entered is already in the list. Please try again!", "CYVETO Email Merge PRO!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
          bAdded = false;
        }
				
			}

			// On a duplicate this rewrites the existing node's text with the entered casing before
			// saving.
			docNode.InnerText = strValue;
			
			doc.Save(Application.StartupPath + sXMLEmailPath);

      return bAdded;
			
		}

	

		/// <summary>
		/// Deletes the first root child whose text matches strValue, ignoring case, then saves; no
		/// match leaves the file unchanged.
		/// </summary>
		private void RemoveXML( string strValue)
		{
	
			XmlTextReader r = new XmlTextReader(Application.StartupPath + sXMLEmailPath); 
			r.WhitespaceHandling =  WhitespaceHandling.None; 
			r.XmlResolver = null;

			XmlDocument doc = new XmlDocument();
			doc.Load(r); 
			r.Close();

			// Uses the same split and the same root lookup as AddNew, so both walk the file in the
			// same way.
			string[] nodeElements = strValue.Split("/".ToCharArray());

			XmlNode docNode = doc.FirstChild;
			docNode = docNode.NextSibling;

			XmlNode parentNode;
			for(int j = 0; j<=nodeElements.Length-1; j++)
			{
				parentNode = docNode;
				docNode = docNode.FirstChild;
				while(docNode !=null && docNode.InnerText.ToLower() != nodeElements[j].ToLower())
				{
					docNode = docNode.NextSibling;
				}

				// After a removal, docNode still points at the detached node. With more than one
				// segment, the next pass searches that node's children.
				if(docNode != null)
				{
					parentNode.RemoveChild(docNode);
				}
			}

			doc.Save(Application.StartupPath + sXMLEmailPath);

		}
		#endregion

       
		
        #endregion

        private void btnRemove_Click(object sender, System.EventArgs e)
		{

            // SelectedValue is null when the list is empty or nothing is selected.
            if (lstFrom.SelectedValue == null)
            {
                return;
            }
            
			// Only Yes changes the file; No or closing the box leaves the list as it is.
			if(DialogResult.Yes == MessageBox.Show("Are you sure you want to remove this email from the list?", "CYVETO Email Merge PRO!", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question ))
			{
                RemoveXML(lstFrom.SelectedValue.ToString());
                // Reloading rebinds the list from the saved file, so the removed address
                // disappears and the selection resets.
                GetEmailAddressXMLForDDL();
			}

		}

        private void tbpgFrom_Click(object sender, System.EventArgs e)
        {
            // Clicking the bare tab page clears any half-typed address.
            this.txtFrom.Text = "";
        }

        private void btnNew_Click(object sender, System.EventArgs e)
        {
            // Only checks for an "@"; any text containing one is accepted.
            if (txtFrom.Text.IndexOf ("@")==-1)
            {
                MessageBox.Show("Please enter a valid email address!", "CYVETO Email Merge PRO!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation );
                txtFrom.Focus();
                txtFrom.SelectAll();
                return;
            }

            // The list is reloaded only when a new element was added; a duplicate keeps the typed
            // text for correction.
            if (AddNew("Emails", txtFrom.Text.ToString()))
            {
                // The box is cleared only after a successful add, ready for the next address.
                txtFrom.Text = "";
                GetEmailAddressXMLForDDL();
                return;
            }
        }
 

       
	}
}
