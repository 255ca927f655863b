using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Win32;

namespace MailMergePRO
{
	/// <summary>
	/// Summary description for BaseWizardForm.
	/// </summary>
	public partial class BaseWizardForm : System.Windows.Forms.Form
	{
		protected System.Windows.Forms.PictureBox pictureBox2;
		protected System.Windows.Forms.PictureBox picBackGround;
		protected System.Windows.Forms.Label lblTitle;
		protected System.Windows.Forms.PictureBox picLogo;
		protected System.Windows.Forms.Label lblDesc;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public BaseWizardForm()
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
				if ( components != null ) 
				{
							components.Dispose();
				}
			}
			// The base call must run whether or not disposing is true, so the form's own handles
			// are released.
			base.Dispose( disposing );
		}

		//Event called when about to hide form
		public virtual bool AboutToHide(bool GoingNext)
		{
			// Returning false from an override keeps the wizard from hiding this page; the base
			// always allows it.
			return true;
		}

		//Event called when about to show form
		public virtual bool AboutToShow(bool GoingNext)
		{
			// Returning false from an override keeps the wizard from showing this page; the base
			// always allows it.
			return true;
		}
		public delegate void CancelButtonDelegate(string FormName);
		}
}
