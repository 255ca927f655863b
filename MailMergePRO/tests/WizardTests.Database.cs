/*
 * Drives the database-facing wizard steps and the Merge dialog against the SQL Server named in
 * StandInDatabase. RecipientTable rebuilds a three-row table through SqlClient and, when asked,
 * uses Save to write the settings that the later steps and the dialog read. Each test then shows a
 * host or the dialog, sets controls that it finds by reflection and calls private handlers. Forms
 * opened along the way are handled by the `user` callback, and message box texts collect in
 * `messages`.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MailMergePRO.Tests
{
	/// <summary>
	/// Steps 4 and 5 and the Merge dialog against the SQL Server stand-in on 127.0.0.1:1433. Each
	/// test makes its own table of three recipients there.
	/// </summary>
	public partial class WizardTests
	{
		/// <summary>
		/// This is the OLE DB form that the program's settings keep. Its Provider part is stripped
		/// before SqlConnection gets it, because SqlConnection rejects that keyword.
		/// </summary>
		const string StandInDatabase = "Provider=SQLOLEDB.1;Data Source=127.0.0.1,1433;Initial Catalog=Mail;User ID=sa;Password=x";

		static void Save(string key, string value)
		{
			// This is the same settings file under the executable's folder that the wizard pages
			// write with this call.
			clsSettings.UpdateSettingsIntoXML(key, value, AppPath + clsMailMergeFunctions.SETTINGSXMLFILEPATH);
		}

		// Makes the table afresh and, unless only the table is wanted, picks it in the settings.
		static void RecipientTable(string table, bool pick)
		{
			using (SqlConnection db = new SqlConnection(StandInDatabase.Replace("Provider=SQLOLEDB.1;", "")))
			{
				db.Open();
				// Dropping the table first gives each run exactly three rows, inserted as Bob,
				// Ann, Cid. The statements run in this order on the one open connection.
				foreach (string sql in new[] { "DROP TABLE IF EXISTS " + table, "CREATE TABLE " + table + " (Email varchar(100), FirstName varchar(50))",
					"INSERT INTO " + table + " VALUES ('bob@example.org', 'Bob'), ('ann@example.org', 'Ann'), ('cid@example.org', 'Cid')" })
					new SqlCommand(sql, db).ExecuteNonQuery();
			}
			// With pick false, only the table is made, and the step 4 test chooses it through the
			// page's own controls.
			if (!pick)
				return;
			Save("EmailDatabase", StandInDatabase);
			Save("EmailTableName", table);
			Save("EmailTableField_Email", "Email");
			// A real file is saved so that the newsletter check of step 2, which needs an existing
			// file, passes.
			Save("Newsletter", NewsletterFile());
		}

		[Fact]
		public void Step4ListsTablesAndFieldsAndSortsTheRecipients()
		{
			RecipientTable("Step4Clients", false);
			using (WizardHostForm host = ShowHost())
			{
				// Page indexes start at 0 for step 1, so 3 is step 4.
				host.GotoPageNumber(3);
				BaseWizardForm step4 = Page(host);
				TextBox connection = Ctl<TextBox>(step4, "txtConnectionString");
				connection.Text = StandInDatabase;
				// Setting Text from code leaves Modified false, so it is set the way typing would
				// set it before the Leave handler is run to load the table list.
				connection.Modified = true;
				Call(step4, "txtConnectionString_Leave");
				ComboBox tables = Ctl<ComboBox>(step4, "cboTable");
				Assert.Contains("Step4Clients", tables.Items.Cast<object>());
				tables.SelectedItem = "Step4Clients";
				ComboBox fields = Ctl<ComboBox>(step4, "cboEmailField");
				// The fields come back in the column order of the CREATE TABLE.
				Assert.Equal(new object[] { "Email", "FirstName" }, fields.Items.Cast<object>());
				fields.SelectedItem = "Email";

				// All fields shown, a click on a column heading sorts by it, a second click reverses.
				List<string> orders = new List<string>();
				// Play runs this callback while btnViewData_Click waits on the recipient form.
				// Other forms get false, so Play keeps offering them.
				user = f =>
				{
					if (!(f is MailMergeRecipient))
						return false;
					Ctl<Button>(f, "btnShowAllFields").PerformClick();
					ListView list = Ctl<ListView>(f, "lvRecipient");
					// OnColumnClick is protected, so it is reached by reflection. Invoking it
					// raises ColumnClick as a click on the heading would.
					MethodInfo click = typeof(ListView).GetMethod("OnColumnClick", BindingFlags.Instance | BindingFlags.NonPublic);
					for (int i = 0; i < 2; i++)
					{
						// Column 1 holds FirstName once all fields are shown. From the inserted
						// Bob, Ann, Cid, the first click gives Ann,Bob,Cid and the second gives
						// Cid,Bob,Ann.
						click.Invoke(list, new object[] { new ColumnClickEventArgs(1) });
						orders.Add(string.Join(",", list.Items.Cast<ListViewItem>().Select(item => item.SubItems[1].Text)));
					}
					f.Close();
					return true;
				};
				Call(step4, "btnViewData_Click");
				Assert.Equal(new[] { "Ann,Bob,Cid", "Cid,Bob,Ann" }, orders);
			}
		}

		[Fact]
		public void Step5CountsTheRecipientsOfATableAndOfCustomSql()
		{
			// Here the saved settings point step 5 at this table.
			RecipientTable("Step5Clients", true);
			using (WizardHostForm host = ShowHost())
			{
				host.GotoPageNumber(3);
				// Leaving step 4 goes to step 5, which counts the rows of the table.
				host.GotoNextPage();
				Assert.Equal("3", Ctl<Label>(Page(host), "lblCount").Text);

				// The Merge dialog, closed by the user, opens again on the next click.
				Call(Page(host), "btnMerge_Click");
				Ctl<Form>(Page(host), "frm").Close();
				Call(Page(host), "btnMerge_Click");
				Assert.True(Ctl<Form>(Page(host), "frm").Visible);
				Ctl<Form>(Page(host), "frm").Close();
				// Neither click showed a message box.
				Assert.Empty(messages);

				host.GotoPreviousPage();
				Ctl<RadioButton>(Page(host), "rdbtnSQL").Checked = true;
				TextBox sql = Ctl<TextBox>(Page(host), "txtSQL");
				Assert.Equal("SELECT Email FROM Step5Clients", sql.Text);
				// Under SQL Server's usual case-insensitive collation, only Ann matches 'a%', so
				// the count becomes 1.
				sql.Text += " WHERE FirstName LIKE 'a%'";
				host.GotoNextPage();
				Assert.Equal(4, PageIndex(host));
				Assert.Equal("1", Ctl<Label>(Page(host), "lblCount").Text);
				// The Merge button is hidden when a custom query is used.
				Assert.False(Ctl<Button>(Page(host), "btnMerge").Visible);
			}
		}

		[Fact]
		public void MergeCheckReportsAnUnknownField()
		{
			RecipientTable("MergeClients", true);
			// This reloads the settings file into clsSettings' hash table so that the dialog sees
			// the values just saved. The returned value is not used.
			Setting("EmailDatabase");
			// Step 4 sets this for a SQL Server connection string.
			clsMailMergeFunctions.blSQLDB = true;
			using (MailMergeMerge merge = new MailMergeMerge())
			{
				merge.Show();
				TextBox header = Ctl<TextBox>(merge, "txtHeader");
				// Nickname is not a column of the table, but FirstName is.
				header.Text = "Dear «Nickname»,";
				Ctl<Button>(merge, "btnCheck").PerformClick();
				header.Text = "Dear «FirstName»,";
				Ctl<Button>(merge, "btnCheck").PerformClick();
				Ctl<Button>(merge, "btnPreview").PerformClick();
				// The size of the preview's temporary file ends up in slongFileSize, the static
				// that step 2 also fills for a newsletter file.
				Assert.Equal(new FileInfo((string)Field(merge, "strTempFileName")).Length.ToString(), clsMailMergeFunctions.slongFileSize);
			}
			Assert.StartsWith("Please use correct field names!", messages[0]);
			Assert.Contains("Nickname", messages[0]);
			Assert.Equal("Successfull!", messages[1]);

			// The newsletter is read as UTF-8 from a folder whose name has parentheses, and its own
			// field passes the check; a missing one is reported and the dialog still opens.
			string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "mailmerge (x86)")).FullName;
			const string body = "<p>Café «FirstName»</p>";
			File.WriteAllText(Path.Combine(folder, "news.htm"), body);
			// Cleared so that the body the dialog shows comes from the newsletter setting.
			clsMailMergeFunctions.sMessageBody = "";
			foreach (string news in new[] { "news.htm", "missing.htm" })
			{
				Save("Newsletter", Path.Combine(folder, news));
				using (MailMergeMerge merge = new MailMergeMerge())
				{
					// For missing.htm the body stays empty and the check is skipped. Its read
					// error is the last message, asserted after the loop.
					Assert.Equal(news == "news.htm" ? body : "", Ctl<TextBox>(merge, "txtBody").Text);
					if (news != "news.htm")
						continue;
					merge.Show();
					Ctl<Button>(merge, "btnCheck").PerformClick();
					Assert.Equal("Successfull!", messages.Last());
				}
			}
			Assert.StartsWith("The newsletter (" + Path.Combine(folder, "missing.htm") + ") cannot be read.", messages.Last());
		}
	}
}
