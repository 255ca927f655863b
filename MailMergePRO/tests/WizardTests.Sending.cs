/*
 * Covers sending through the Process and Finish pages. Prepare recreates the Subscribers table,
 * saves each setting the run reads, seeds the static merge state in clsMailMergeFunctions and
 * shows a host. The tests then go to the Process page and press its button through btnStop_Click.
 * Results are read from the mails in the SMTP log (Mails, Addressees), the XML sent logs under
 * SentLog, the error log and the Finish page labels. A new Guid subject for each test instance
 * keeps its mails apart from others in the shared log.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Xunit;

namespace MailMergePRO.Tests
{
	/// <summary>
	/// The sending side through the Process and Finish pages, with the SQL Server and SMTP stand-ins
	/// running (stubs/standins.sh): each test mails a table of three rows and reads what the SMTP
	/// stand-in printed to stubs/run/smtp.log.
	/// </summary>
	public partial class WizardTests
	{
		/// <summary>
		/// Five folders up from the test binaries is the repository root, where stubs/run lives.
		/// </summary>
		static readonly string Repo = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."));
		/// <summary>
		/// The names are derived from these addresses: char.ToUpper(row[0]) + row.Substring(1, 2)
		/// turns "amy@…" into "Amy", "ben@…" into "Ben" and "cat@…" into "Cat". The list is already
		/// sorted, so it can be compared with Addressees.
		/// </summary>
		static readonly string[] Rows = { "amy@example.org", "ben@example.org", "cat@example.org" };
		/// <summary>
		/// This is an instance field, so xUnit's new instance for each test gives each test its own
		/// subject.
		/// </summary>
		readonly string subject = "News " + Guid.NewGuid().ToString("N");
		/// <summary>
		/// Commands that the code asks other programs to run are written into this file, named
		/// through STUBS_LOG, and the tests search it by substring.
		/// </summary>
		static readonly string hostsLog = Path.Combine(Path.GetTempPath(), "mailmerge-hosts.log");

		// A fresh table of three rows, the settings that the process reads, and a merged body as
		// the Merge dialog leaves it.
		WizardHostForm Prepare(string mailServer)
		{
			// The Report folder is removed so that the Finish test's Single() sees only this run's
			// report.
			if (Directory.Exists(Path.Combine(AppPath, "Report")))
				Directory.Delete(Path.Combine(AppPath, "Report"), true);
			using (SqlConnection db = new SqlConnection(StandInDatabase.Replace("Provider=SQLOLEDB.1;", "")))
			{
				db.Open();
				new SqlCommand("DROP TABLE IF EXISTS Subscribers; CREATE TABLE Subscribers (Email varchar(100), FirstName varchar(50))", db).ExecuteNonQuery();
				foreach (string row in Rows)
				{
					SqlCommand insert = new SqlCommand("INSERT INTO Subscribers VALUES (@Email, @Name)", db);
					insert.Parameters.AddWithValue("@Email", row);
					insert.Parameters.AddWithValue("@Name", char.ToUpper(row[0]) + row.Substring(1, 2));
					insert.ExecuteNonQuery();
				}
			}
			// The array holds key and value pairs, saved two at a time below.
			string[] settings = { "Newsletter", NewsletterFile(), "EmailFrom", "news@example.org", "EmailSubject", subject, "MailServer", mailServer,
				"EmailDatabase", StandInDatabase, "EmailTableName", "Subscribers", "EmailTableField_Email", "Email" };
			for (int i = 0; i < settings.Length; i += 2)
				Save(settings[i], settings[i + 1]);
			// These statics outlive a test, so each one is set here as step 4 and the Merge dialog
			// would leave them. «FirstName» in the body becomes each row's name, so ben's mail
			// reads "Dear Ben,".
			clsMailMergeFunctions.blSQLDB = true;
			clsMailMergeFunctions.sMessageHeader = clsMailMergeFunctions.sMessageFooter = "";
			clsMailMergeFunctions.sMessageBody = "<p>Dear «FirstName»,</p>";
			clsMailMergeFunctions.bReportCreated = false;
			// The file is emptied so that the substring checks see only this test's commands.
			File.WriteAllText(hostsLog, "");
			Environment.SetEnvironmentVariable("STUBS_LOG", hostsLog);
			WizardHostForm host = ShowHost();
			// TotalCount matches the three rows inserted.
			host.StoreData("TotalCount", Rows.Length);
			return host;
		}

		// The mails with this test's subject that the SMTP stand-in received, from the addressee on.
		string[] Mails()
		{
			// Mails are split at each "MESSAGE FOLLOWS". The apostrophe after the subject ends the
			// logged subject line, so a longer subject that starts the same way is not kept. Each
			// kept mail is cut to begin just after "To: <", which is 5 characters.
			return File.ReadAllText(Path.Combine(Repo, "stubs/run/smtp.log")).Split(new[] { "MESSAGE FOLLOWS" }, StringSplitOptions.None)
				.Where(m => m.Contains("Subject: " + subject + "'")).Select(m => m.Substring(m.IndexOf("To: <") + 5)).ToArray();
		}

		/// <summary>
		/// The address runs to the first '&gt;'. Sorting makes the comparison independent of the
		/// order in which the mails were sent.
		/// </summary>
		string[] Addressees() { return Mails().Select(m => m.Remove(m.IndexOf('>'))).OrderBy(m => m).ToArray(); }

		static XmlElement SentLogOf(int nth)
		{
			XmlDocument log = new XmlDocument();
			// Logs are ordered by write time, so nth 0 is the first run's log and 1 is the next.
			log.Load(Directory.GetFiles(SentLog).OrderBy(f => File.GetLastWriteTime(f)).ElementAt(nth));
			return log.DocumentElement;
		}

		static void SendNow(WizardHostForm host)
		{
			// Process is page index 5 in iWizardPage.
			host.GotoPageNumber((int)MailMergeData.iWizardPage.Process);
			// On the Process page, one handler both starts and stops sending. Here it starts the
			// run, and the assertions after the call expect the run to be over.
			Call(Page(host), "btnStop_Click");
		}

		[Fact]
		public void SendNowMailsEachRowMergedThenFinishReportsAndStartsAgain()
		{
			using (WizardHostForm host = Prepare("127.0.0.1"))
			{
				SendNow(host);
				Assert.Equal(Rows, Addressees());
				Assert.Contains(Mails(), m => m.StartsWith("ben@") && m.Contains("<p>Dear Ben,</p>"));
				XmlElement log = SentLogOf(0);
				Assert.Equal("Completed", log.GetAttribute("Status"));
				Assert.Equal(3, log.SelectNodes("EmailSent[@Sent='True']").Count);

				MailMergeFinish finish = (MailMergeFinish)Page(host);
				// The label's exact text includes the space before the period.
				Assert.Equal("3 emails sent successfully .", Ctl<Label>(finish, "lblResult").Text);
				string report = Directory.GetFiles(Path.Combine(AppPath, "Report")).Single();
				Assert.Contains("<td>" + subject + "</td>", File.ReadAllText(report));
				Call(finish, "llblReport_LinkClicked");
				// The report opens asynchronously, so the log is polled up to 50 times at 100 ms,
				// which is 5 seconds, before asserting.
				for (int i = 0; i < 50 && !File.ReadAllText(hostsLog).Contains("IExplore"); i++)
					Thread.Sleep(100);
				Assert.Contains("Beep", File.ReadAllText(hostsLog));
				Assert.Contains("IExplore " + report, File.ReadAllText(hostsLog));

				Call(finish, "llblStart_LinkClicked");
				// Starting again returns the host to page 0, which is step 1.
				Assert.Equal(0, PageIndex(host));
			}
		}

		[Fact]
		public void SendNowAttachesEachFileOfTheList()
		{
			string[] files = { Path.Combine(Path.GetTempPath(), "mailmerge-a.txt"), Path.Combine(Path.GetTempPath(), "mailmerge-b.txt") };
			foreach (string file in files)
				File.WriteAllText(file, "attached");
			using (WizardHostForm host = Prepare("127.0.0.1"))
			{
				// The attachment list is saved after Prepare, with the file paths joined by ';'.
				Save("EmailAttach", string.Join(";", files));
				SendNow(host);
				Assert.Equal(Rows, Addressees());
				Assert.All(Mails(), m => Assert.True(m.Contains("mailmerge-a.txt") && m.Contains("mailmerge-b.txt"), m));
			}
		}

		[Fact]
		public void StopThenStartOffersToResumeAndSendsTheRest()
		{
			using (WizardHostForm host = Prepare("127.0.0.1"))
			{
				host.GotoPageNumber((int)MailMergeData.iWizardPage.Process);
				BaseWizardForm process = Page(host);
				// Stop is pressed while the first mail goes out: the run ends before the second.
				Label sending = Ctl<Label>(process, "lblEmail");
				// lblEmail shows the address being sent. When it shows the first one, the handler
				// is called again inside the run, which stops it, so exactly one mail goes out.
				sending.TextChanged += (o, e) => { if (sending.Text == Rows[0]) Call(process, "btnStop_Click"); };
				Call(process, "btnStop_Click");
				Assert.Equal("Start", Ctl<Button>(process, "btnStop").Text);
				Assert.Single(Mails());
				// An empty Status marks a run that did not finish.
				Assert.Equal("", SentLogOf(0).GetAttribute("Status"));

				Thread.Sleep(1000); // a sent log is named by the second it starts
				// "Yes" answers the prompt about the stopped run, and only the two unsent rows are
				// then mailed, into a second log.
				answer = "Yes";
				Call(process, "btnStop_Click");
				Assert.StartsWith("The last sending process has been stopped and \nonly 1 emails were sent", messages.Single());
				Assert.Equal(Rows, Addressees());
				Assert.Equal("Completed", SentLogOf(1).GetAttribute("Status"));
				Assert.IsType<MailMergeFinish>(Page(host));
			}
		}

		[Fact]
		public void ResumeFromStep1MailsOnlyWhatTheLogDidNotSend()
		{
			Directory.CreateDirectory(SentLog);
			// Only ben is marked Sent="False", so resuming must mail him alone.
			File.WriteAllText(Path.Combine(SentLog, "2026_1_2_3_4_5.xml"), "<?xml version=\"1.0\"?><SentEmails Status=\"Completed\" TotalCount=\"3\" Resumed=\"\">" +
				"<EmailSent Count=\"1\" Sent=\"True\">amy@example.org</EmailSent><EmailSent Count=\"2\" Sent=\"False\">ben@example.org</EmailSent>" +
				"<EmailSent Count=\"3\" Sent=\"True\">cat@example.org</EmailSent></SentEmails>");
			using (WizardHostForm host = Prepare("127.0.0.1"))
			{
				Ctl<RadioButton>(Page(host), "rdbtnResume").Checked = true;
				Ctl<TextBox>(Page(host), "txtLogFile").Text = "2026_1_2_3_4_5.xml";
				// "Cancel" refuses the resume prompt and leaves the button as Send Now. The next
				// press, answered "OK", sends, so every recorded message is that prompt.
				answer = "Cancel";
				SendNow(host);
				Assert.Equal("Send Now", Ctl<Button>(Page(host), "btnStop").Text);
				answer = "OK";
				Call(Page(host), "btnStop_Click");
				Assert.All(messages, m => Assert.StartsWith("You are just about to resume the previous email merge.", m));
				Assert.Equal(new[] { Rows[1] }, Addressees());
				// The new run's log, the second by write time, is marked as resumed.
				Assert.Equal("Resumed", SentLogOf(1).GetAttribute("Resumed"));
			}
		}

		[Fact]
		public void RefusingMailServerLogsErrorsAndTheRunFinishes()
		{
			// Nothing listens on this loopback address: every connection is refused.
			using (WizardHostForm host = Prepare("127.0.0.2"))
			{
				SendNow(host);
				// Each refused row is logged unsent, listed in the error log in row order, and
				// joined into txtNotSent with a trailing ';'.
				Assert.Equal(3, SentLogOf(0).SelectNodes("EmailSent[@Sent='False']").Count);
				XmlDocument errors = new XmlDocument();
				errors.Load(AppPath + "/CYVETOEmailMergePRO_ErrorLog.xml");
				Assert.Equal(Rows, errors.SelectNodes("//EmailTo").Cast<XmlNode>().Select(n => n.InnerText));
				Assert.Equal("3 emails not sent.", Ctl<Label>(Page(host), "lblResult").Text);
				Assert.Equal(string.Join(";", Rows) + ";", Ctl<TextBox>(Page(host), "txtNotSent").Text);
			}
		}

		[Fact]
		public void AFieldTheTableLacksStopsTheRunUnfinished()
		{
			using (WizardHostForm host = Prepare("127.0.0.1"))
			{
				// The body names a column that the table lacks, so the run stops at the first row
				// before any mail is sent.
				clsMailMergeFunctions.sMessageBody = "<p>Dear «Nickname»,</p>";
				SendNow(host);
				Assert.StartsWith("The sending process has been stopped at amy@example.org.", messages.Single());
				Assert.Empty(Mails());
				Assert.Equal("", SentLogOf(0).GetAttribute("Status"));
				Assert.IsType<MailMergeProcess>(Page(host));
				Assert.Equal("Start", Ctl<Button>(Page(host), "btnStop").Text);
			}
		}

		[Fact]
		public void ALastRunOfMoreThan32767AddressesIsReadBeforeSending()
		{
			Directory.CreateDirectory(SentLog);
			// Both 40000 and 33000 exceed 32767, the largest Int16. Reading this log must still
			// let all three rows be mailed.
			File.WriteAllText(Path.Combine(SentLog, "2026_1_2_3_4_5.xml"), "<?xml version=\"1.0\"?><SentEmails Status=\"\" TotalCount=\"40000\" Resumed=\"\">" +
				"<EmailSent Count=\"33000\" TimeSent=\"now\" Sent=\"True\">x@example.org</EmailSent></SentEmails>");
			using (WizardHostForm host = Prepare("127.0.0.1"))
			{
				SendNow(host);
				Assert.Equal(Rows, Addressees());
			}
		}

		[Fact]
		public void TestEmailReachesTheMailServer()
		{
			// Prepare is used for its saved settings and merge state. The host it returns is
			// disposed at the end.
			using (Prepare("127.0.0.1"))
			using (MailMergeTest test = new MailMergeTest())
			{
				test.Show();
				Ctl<TextBox>(test, "txtEmailAddress").Text = "tester@example.org";
				Call(test, "btnSend_Click");
				Assert.Equal("The email has been successfully sent to tester@example.org", messages.Single());
				Assert.Equal(new[] { "tester@example.org" }, Addressees());

				// A newsletter page in UTF-8 comes through whole.
				HttpListener web = new HttpListener();
				web.Prefixes.Add("http://127.0.0.1:8090/");
				web.Start();
				// BeginGetContext serves only the first request, which is the one the second send
				// makes.
				web.BeginGetContext(r =>
				{
					HttpListenerContext page = web.EndGetContext(r);
					byte[] body = Encoding.UTF8.GetBytes("<p>Café</p>");
					page.Response.OutputStream.Write(body, 0, body.Length);
					page.Response.Close();
				}, null);
				// The newsletter is now an http address, which step 2 accepts without any file
				// check.
				Save("Newsletter", "http://127.0.0.1:8090/news.htm");
				Call(test, "btnSend_Click");
				web.Stop();
				// The second message box comes from this send.
				Assert.Equal(2, messages.Count);
				// The SMTP stand-in prints the mail's bytes: é is UTF-8's C3 A9.
				Assert.Contains(Mails(), m => m.Contains(@"<p>Caf\xc3\xa9</p>"));

				// A missing newsletter is reported as a failed send.
				Save("Newsletter", Path.Combine(Path.GetTempPath(), "mailmerge-missing.htm"));
				Call(test, "btnSend_Click");
				// A newsletter that cannot be read ends the send with the failure message.
				Assert.StartsWith("The email has not been sent.", messages.Last());
			}
		}
	}
}
