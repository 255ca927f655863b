/*
 * Entry point that asks the CYVETO registration library for the product's status and turns the
 * result into text. The wizard host form is shown modally only when that text is "Registered" or
 * "Trialling", with a matching label. Any other text, or an exception while querying the library,
 * shows a message and ends the program.
 */
using System;
using System.Windows.Forms;
using CYVETO.Registration2002;

namespace MailMergePRO
{
	public class Startup
	{
		public static Registration RegDriver;

		[STAThread]
		static void Main() 
		{
			string regInfo;
			try
			{
				Registration regDriver = new Registration(enumRegisterType.Days,10,"CYVETO Email Merge PRO!","6.02","","http://www.vendor.example/EmailMergePRO/","http://www.vendor.example/EmailMergePRO/");
                byte[] repPath = new byte[32];
				regInfo = regDriver.Decrypt(regDriver.IsRegistered(), repPath);
			}
			catch
			{
				MessageBox.Show("The CYVETO Registration DLL could not be located. This application cannot continue");
				return;
			}

			WizardHostForm myForm = new WizardHostForm();

			// The text is matched exactly, case included, so any other value falls through to the
			// default branch.
			switch(regInfo)
			{
				case "Registered":
					myForm.lblRegistered.Text =" The Product is registered";
					break;
				case "Trialling":
					myForm.lblRegistered.Text =" The Product is unregistered and still on trial";
					break;
				case "Unregistered":
				default:
					MessageBox.Show("This software is unregistered.");
					return;
			}

			myForm.ShowDialog();
		}
	}
}
