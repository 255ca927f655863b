/*
 * Two small structs whose ToString returns a name, so list controls display that name.
 */
using System.Windows.Forms;

namespace MailMergePRO
{
	public struct sctPage
	{
		public BaseWizardForm Form;

		public override string ToString()
		{
			return Form.Name;
		}
	}

	public struct NameValue
	{
		public string Name;
		public string Value;

		public override string ToString()
		{
			return Name;
		}
	}
}
