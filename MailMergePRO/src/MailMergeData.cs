namespace MailMergePRO
{
	/// <summary>
	/// Data shared by the wizard host and its pages.
	/// </summary>
	public class MailMergeData
	{
		// Page indexes in the order WizardHostForm_Load adds the pages.
		public enum iWizardPage
		{
			Wizard = 0,
			Load = 1,
			Process = 5,
			Finish = 6
		}
	}
}
