/*
 * Lays out a borderless, caption-less form with a header band across the top and a strip down the
 * left, which derived wizard pages inherit. Pages can veto a move by overriding AboutToHide and
 * AboutToShow, which both accept by default. Under Mono the form raises Enter itself each time it
 * becomes visible.
 */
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
		/// <summary>
		/// Protected so derived pages can set the title and description text and the images; the
		/// top band stretches with the form's width and the left strip with its height.
		/// </summary>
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
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.pictureBox2 = new System.Windows.Forms.PictureBox();
			this.picBackGround = new System.Windows.Forms.PictureBox();
			this.lblTitle = new System.Windows.Forms.Label();
			this.picLogo = new System.Windows.Forms.PictureBox();
			this.lblDesc = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// pictureBox2
			// 
			this.pictureBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
			this.pictureBox2.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.pictureBox2.Location = new System.Drawing.Point(0, 70);
			this.pictureBox2.Name = "pictureBox2";
			this.pictureBox2.Size = new System.Drawing.Size(160, 381);
			this.pictureBox2.TabIndex = 0;
			this.pictureBox2.TabStop = false;
			// 
			// picBackGround
			// 
			this.picBackGround.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.picBackGround.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picBackGround.Location = new System.Drawing.Point(0, 0);
			this.picBackGround.Name = "picBackGround";
			this.picBackGround.Size = new System.Drawing.Size(686, 70);
			this.picBackGround.TabIndex = 1;
			this.picBackGround.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.Location = new System.Drawing.Point(16, 8);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(560, 24);
			this.lblTitle.TabIndex = 2;
			// 
			// picLogo
			// 
			this.picLogo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.picLogo.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.picLogo.Location = new System.Drawing.Point(614, 8);
			this.picLogo.Name = "picLogo";
			this.picLogo.Size = new System.Drawing.Size(56, 56);
			this.picLogo.TabIndex = 3;
			this.picLogo.TabStop = false;
			// 
			// lblDesc
			// 
			this.lblDesc.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
			this.lblDesc.Location = new System.Drawing.Point(32, 40);
			this.lblDesc.Name = "lblDesc";
			this.lblDesc.Size = new System.Drawing.Size(560, 24);
			this.lblDesc.TabIndex = 4;
			// 
			// BaseWizardForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(686, 451);
			this.ControlBox = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.lblDesc,
																		  this.picLogo,
																		  this.lblTitle,
																		  this.picBackGround,
																		  this.pictureBox2});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Name = "BaseWizardForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.ResumeLayout(false);

		}
		#endregion

		// Under Mono a page shown again as an MDI child gets no Enter event, and the pages load
		// their settings on Enter; Windows raises it itself.
		protected override void OnVisibleChanged(System.EventArgs e)
		{
			base.OnVisibleChanged(e);
			if (Visible && System.Type.GetType("Mono.Runtime") != null)
				OnEnter(e);
		}

		//Event called when about to hide form
		public virtual bool AboutToHide(bool GoingNext)
		{
			// GoingNext gives the direction of the move; this default ignores it and always
			// accepts.
			return true;
		}

		//Event called when about to show form
		public virtual bool AboutToShow(bool GoingNext)
		{
			return true;
		}
		public delegate void CancelButtonDelegate(string FormName);
		}
}
