/*
 * Holds the shared harness and the tests for start-up, menus, steps 1 to 3, the settings dialog
 * and the error log. The constructor copies the files of the "shipped" folder into
 * Application.StartupPath and clears SentLog, and Dispose deletes them again, so each test begins
 * with the shipped data. A 50 ms Windows Forms timer runs Play, which answers message boxes with
 * `answer` and passes other visible forms to `user`. Tests set `answer` or `user` before the call
 * that opens a dialog. Field, Ctl and Call reach private fields and handlers by reflection, and
 * Page gets the host's current page.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MailMergePRO.Tests
{
	/// <summary>
	/// The program's tasks, each through its own forms as WizardHostForm joins them. The program
	/// keeps its files beside the running executable (Application.StartupPath), so each test puts
	/// the shipped data files there and a timer plays the user in the dialogs the code shows.
	/// </summary>
	public partial class WizardTests : IDisposable
	{
		static readonly string AppPath = Application.StartupPath;
		static readonly string SentLog = Path.Combine(AppPath, "SentLog");
		/// <summary>
		/// The list is read once, and the constructor and Dispose walk the same files.
		/// </summary>
		static readonly string[] DataFiles = Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "shipped"));
		/// <summary>
		/// This timer ticks on the UI thread, and only while a message loop runs: inside a shown
		/// dialog, Main's loop or DoEvents.
		/// </summary>
		readonly Timer player = new Timer { Interval = 50 };
		/// <summary>
		/// A box still visible on a later tick is neither clicked again nor recorded twice.
		/// </summary>
		readonly HashSet<Form> answered = new HashSet<Form>();
		readonly List<string> messages = new List<string>();
		/// <summary>
		/// This is compared with button texts after '&amp;' is removed, so "&amp;Yes" matches
		/// "Yes".
		/// </summary>
		string answer = "OK";
		Func<Form, bool> user;

		public WizardTests()
		{
			foreach (string f in DataFiles)
				File.Copy(f, Path.Combine(AppPath, Path.GetFileName(f)), true);
			if (Directory.Exists(SentLog))
				Directory.Delete(SentLog, true);
			player.Tick += Play;
			player.Start();
		}

		public void Dispose()
		{
			player.Dispose();
			foreach (string f in DataFiles)
				File.Delete(Path.Combine(AppPath, Path.GetFileName(f)));
			if (Directory.Exists(SentLog))
				Directory.Delete(SentLog, true);
		}

		// Answers each message box once with `answer` and hands the other shown forms to `user`
		// until it returns true. The timer does not tick again while a handler waits in a dialog.
		void Play(object sender, EventArgs e)
		{
			// The visible forms are copied into an array first because clicking a button can close
			// a form and change OpenForms during the loop.
			foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToArray())
			{
				if (f.GetType().Name == "MessageBoxForm")
				{
					if (!answered.Add(f))
						continue;
					// The buttons array may hold null slots. First throws when no button carries
					// `answer`, which fails the test.
					messages.Add((string)Field(f, "msgbox_text"));
					((Button[])Field(f, "buttons")).First(b => b != null && b.Text.Replace("&", "") == answer).PerformClick();
				}
				else if (user != null && user(f))
					user = null;
			}
		}

		static object Field(object o, string name)
		{
			// The search climbs the base types because GetField with NonPublic does not return a
			// base class's private fields, and the page controls such as lblTitle are declared on
			// BaseWizardForm.
			for (Type t = o.GetType(); t != null; t = t.BaseType)
			{
				FieldInfo fi = t.GetField(name, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
				if (fi != null)
					return fi.GetValue(o);
			}
			throw new MissingFieldException(o.GetType().Name, name);
		}

		static T Ctl<T>(object form, string name) { return (T)Field(form, name); }

		// Runs a page's event handler as a click on it would; the handlers read neither argument.
		static void Call(object o, string method)
		{
			// The object array of length two passes null for both sender and event arguments.
			o.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(o, new object[2]);
		}

		static WizardHostForm ShowHost()
		{
			WizardHostForm host = new WizardHostForm();
			host.Show();
			// Pending messages are processed so that the first page is shown before the test goes
			// on.
			Application.DoEvents();
			return host;
		}

		static int PageIndex(WizardHostForm host) { return (int)Field(host, "intCurrentPage"); }

		/// <summary>
		/// aylPages holds the pages in order, indexed by intCurrentPage.
		/// </summary>
		static BaseWizardForm Page(WizardHostForm host) { return (BaseWizardForm)((ArrayList)Field(host, "aylPages"))[PageIndex(host)]; }

		static string Setting(string key)
		{
			// The settings file is reloaded from disk so that the value reflects what a page just
			// wrote.
			clsSettings.loadSettingsIntoHash(AppPath + clsMailMergeFunctions.SETTINGSXMLFILEPATH);
			return clsSettings.GetHashValue(key);
		}

		static string NewsletterFile()
		{
			// The same path is rewritten on each call.
			string news = Path.Combine(Path.GetTempPath(), "mailmerge-news.htm");
			File.WriteAllText(news, "<p>News</p>");
			return news;
		}

		[Fact]
		public void StartShowsTheRegistrationStatus()
		{
			// A fresh trial, as on a first start, whatever earlier runs counted: the file, the hidden
			// copy and the registry key where the library keeps the trial are deleted.
			new CYVETO.Registration2002.Registration(CYVETO.Registration2002.enumRegisterType.Days, 10, "CYVETO Email Merge PRO!", "6.02", "", "", "");
			// Global is fetched by name from the registration library's assembly, and its static
			// path properties are read by reflection.
			Type global = typeof(CYVETO.Registration2002.Registration).Assembly.GetType("CYVETO.Registration2002.Global");
			File.Delete((string)global.GetProperty("gstrHiddenFileLocation").GetValue(null));
			// With false, a missing key is not an error.
			Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree((string)global.GetProperty("gstrRegistryLocation").GetValue(null), false);
			File.Delete(Path.Combine(Path.GetDirectoryName(typeof(CYVETO.Registration2002.Registration).Assembly.Location), "common.cyveto"));
			string status = null;
			bool evaluating = false;
			user = f =>
			{
				// Find with true also searches nested children.
				Control eval = f.Controls.Find("ctlEval2", true).FirstOrDefault();
				if (eval != null && !evaluating)
				{
					// The trial's welcome page: the user picks Continue evaluation.
					evaluating = true;
					// OnClick is protected, and invoking it acts as a click on the control.
					eval.GetType().GetMethod("OnClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(eval, new object[] { EventArgs.Empty });
					return false;
				}
				if (!(f is WizardHostForm))
					return false;
				status = ((WizardHostForm)f).lblRegistered.Text;
				// Any message box raised while the window closes is answered Yes.
				answer = "Yes";
				// BeginInvoke closes the host after this tick returns, not inside it.
				f.BeginInvoke((MethodInvoker)f.Close);
				return true;
			};
			// Main is static and non-public. Its message loop runs until the host closes, and the
			// timer keeps ticking inside it.
			typeof(Startup).GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, null);
			Assert.True(evaluating);
			Assert.Equal(" The Product is unregistered and still on trial", status);
		}

		// Presses a button of the registration wizard (frmWizard) when it is the form shown.
		static Func<Form, bool> InWizard(params string[] buttons)
		{
			return f =>
			{
				if (f.GetType().Name != "frmWizard")
					return false;
				foreach (string button in buttons)
					((Button)f.Controls[button]).PerformClick();
				return true;
			};
		}

		[Fact]
		public void HelpAboutClosedWithOkLeavesTheMainWindowGoingOnToStep2()
		{
			using (WizardHostForm host = ShowHost())
			{
				user = InWizard("cmdAccept");
				Call(host, "mnuHelpAbout_Click");
				// A null `user` shows that the About box was reached and handled.
				Assert.Null(user);
				Ctl<Button>(host, "btnNext").PerformClick();
				Assert.Equal(1, PageIndex(host));
			}
		}

		[Fact]
		public void MenusAndLinksAskForThePageTheFolderAndTheUpdater()
		{
			// hostsLog is declared in the other part of this class.
			File.WriteAllText(hostsLog, "");
			Environment.SetEnvironmentVariable("STUBS_LOG", hostsLog);
			using (WizardHostForm host = ShowHost())
			{
				Call(host, "mnuHelpCYVETOKnowledgeBase_Click");
				Call(host, "menuItem2_Click");
				Call(host, "lnkCheckForUpdate_LinkClicked");
				// The privacy link of the About box, which then goes Register Now > OK.
				Func<Form, bool> registerThenOk = InWizard("cmdNext", "cmdAccept");
				user = f =>
				{
					if (f.GetType().Name == "frmWizard")
						Call(f, "lklPrivacy_LinkClicked");
					return registerThenOk(f);
				};
				Call(host, "mnuHelpAbout_Click");
				Ctl<Button>(host, "btnNext").PerformClick();
				Assert.Equal(1, PageIndex(host));
			}
			string[] asked = { "IExplore http://www.vendor.example/kb", "explorer.exe " + SentLog, "wiseupdt.exe", "IExplore http://www.company.example/company/privacy.aspx" };
			// The commands arrive asynchronously, so the log is polled up to 5 seconds until all
			// four appear.
			for (int i = 0; i < 50 && !asked.All(File.ReadAllText(hostsLog).Contains); i++)
				System.Threading.Thread.Sleep(100);
			Assert.All(asked, a => Assert.Contains(a, File.ReadAllText(hostsLog)));
		}

		[Fact]
		public void Step1RefusesResumeWithoutALogAndAcceptsAValidLog()
		{
			using (WizardHostForm host = ShowHost())
			{
				BaseWizardForm step1 = Page(host);
				Ctl<RadioButton>(step1, "rdbtnResume").Checked = true;
				// The constructor removed SentLog, so with no log to resume the choice falls back
				// to Start.
				Assert.True(Ctl<RadioButton>(step1, "rdbtnStart").Checked);

				Directory.CreateDirectory(SentLog);
				File.WriteAllText(Path.Combine(SentLog, "2026_1_2_3_4_5.xml"), "<?xml version=\"1.0\"?><SentEmails Status=\"Stopped\" TotalCount=\"2\" Resumed=\"False\"><EmailSent Count=\"1\" TimeSent=\"now\" Sent=\"True\">ann@example.org</EmailSent></SentEmails>");
				Ctl<RadioButton>(step1, "rdbtnResume").Checked = true;
				// Resume with no log picked is refused, and the host stays on page 0.
				host.GotoNextPage();
				Assert.Equal(0, PageIndex(host));
				Assert.Contains("Please select a log file using the select button.", messages);

				// The log list's button column hands the picked file name to DataGridButtonAction.
				user = f =>
				{
					PreviousLogs logs = f as PreviousLogs;
					if (logs == null)
						return false;
					// The grid's data set has a Logfile table, and row 0 is the single log written
					// above.
					DataRow row = ((DataSet)logs.dgdLogFile.DataSource).Tables["Logfile"].Rows[0];
					Assert.Equal("Stopped", row["Status"]);
					// This is the call the grid's button column makes, and it hands over the
					// picked file name.
					logs.DataGridButtonAction("FileNames", (string)row["FileNames"]);
					return true;
				};
				Call(step1, "btnOpen_Click");
				host.GotoNextPage();
				Assert.Equal(1, PageIndex(host));
				Assert.Equal("2026_1_2_3_4_5.xml", clsMailMergeFunctions.strResumeLog);
				// Leaving step 1 keeps the chosen log's name and loads its sent addresses.
				Assert.True(clsSentEmailManager.HasBeenSent("ann@example.org"));
			}
		}

		[Fact]
		public void Step2SavesTheNewsletter()
		{
			string news = NewsletterFile();
			using (WizardHostForm host = ShowHost())
			{
				host.GotoNextPage();
				// The second press hits step 2's check on an empty text box.
				host.GotoNextPage();
				Assert.Equal(1, PageIndex(host));
				Assert.Contains("Please select a newsletter file or enter its web address!", messages);

				Ctl<TextBox>(Page(host), "txtNewsletter").Text = news;
				host.GotoNextPage();
				Assert.Equal(2, PageIndex(host));
				Assert.Equal(news, Setting("Newsletter"));
			}
			using (WizardHostForm host = ShowHost())
			{
				host.GotoNextPage();
				Assert.Equal(news, Ctl<TextBox>(Page(host), "txtNewsletter").Text);
			}
		}

		[Fact]
		public void Step3RefusesAnEmptySubjectAndSavesItsSettings()
		{
			// The newsletter is saved so that step 2 shows it and lets the host go on to step 3.
			clsSettings.UpdateSettingsIntoXML("Newsletter", NewsletterFile(), AppPath + clsMailMergeFunctions.SETTINGSXMLFILEPATH);
			// The mail server check connects to port 25; the SMTP stand-in may already listen there.
			TcpListener smtp = new TcpListener(IPAddress.Loopback, 25);
			// If port 25 is already taken, the SocketException means the listener already there
			// answers the check instead.
			try { smtp.Start(); } catch (SocketException) { smtp = null; }
			try
			{
				using (WizardHostForm host = ShowHost())
				{
					host.GotoNextPage();
					host.GotoNextPage();
					// Pending messages are processed so that step 3 fills its fields, including
					// the mail server.
					Application.DoEvents();
					BaseWizardForm step3 = Page(host);
					Assert.Equal("127.0.0.1", Ctl<TextBox>(step3, "txtMailServer").Text);
					Ctl<ComboBox>(step3, "ddlEmailFrom").Text = "news@example.org";
					host.GotoNextPage();
					Assert.Equal(2, PageIndex(host));
					Assert.Contains("Please enter 'Email Subject'!", messages);
					// Nothing is saved while the step refuses to go on.
					Assert.Equal("", Setting("EmailFrom"));

					Ctl<TextBox>(step3, "txtEmailSubject").Text = "June news";
					host.GotoNextPage();
					Assert.Equal(3, PageIndex(host));
					Assert.Equal("June news", Setting("EmailSubject"));
					Assert.Equal("news@example.org", Setting("EmailFrom"));
					Assert.Equal("True", Setting("EmailHTMLFormat"));
				}
			}
			finally
			{
				if (smtp != null)
					smtp.Stop();
			}
		}

		[Fact]
		public void SettingsDialogAddsAndRemovesAnAddress()
		{
			string file = AppPath + clsMailMergeFunctions.FROMXMLFILEPATH;
			// The dialog is a shared instance, so the test hides it rather than disposing it.
			MailMergeSettings settings = MailMergeSettings.GetMailMergeSettings;
			settings.sXMLEmailPath = clsMailMergeFunctions.FROMXMLFILEPATH;
			settings.Show();
			try
			{
				Ctl<TextBox>(settings, "txtFrom").Text = "no address";
				Ctl<Button>(settings, "btnNew").PerformClick();
				Assert.Contains("Please enter a valid email address!", messages);
				Ctl<TextBox>(settings, "txtFrom").Text = "editor@example.org";
				Ctl<Button>(settings, "btnNew").PerformClick();
				// The new address is written to the From file beside the executable.
				Assert.Equal(new[] { "editor@example.org" }, clsSettings.ReadEmailFromXML(file).Cast<string>());

				ListBox list = Ctl<ListBox>(settings, "lstFrom");
				Assert.Contains("editor@example.org", list.Items.Cast<string>());
				list.SelectedItem = "editor@example.org";
				// "Yes" confirms the removal prompt.
				answer = "Yes";
				Ctl<Button>(settings, "btnRemove").PerformClick();
				Assert.Empty(clsSettings.ReadEmailFromXML(file));
				Assert.Empty(list.Items);
			}
			finally
			{
				settings.Hide();
			}
		}

		[Fact]
		public void ErrorLogShowsTheLoggedErrors()
		{
			using (MailMergePROLog empty = new MailMergePROLog())
			{
				empty.Show();
				// An empty log shows this message when the form is shown.
				Assert.Contains("There are no errors in the log", messages);
			}
			clsEmailLogWriter.AddErrorIntoXML(AppPath + clsMailMergeFunctions.ERRORLOGPATH, "Error", "bad@example.org", "June news", "Mailbox unavailable", "2026-01-02");
			DataView errors = null;
			user = f =>
			{
				if (!(f is MailMergePROLog))
					return false;
				errors = (DataView)Ctl<DataGrid>(f, "dgdErrorLog").DataSource;
				Ctl<Button>(f, "btnOK").PerformClick();
				return true;
			};
			using (WizardHostForm host = ShowHost())
				Call(host, "menuItem3_Click");
			Assert.Equal(1, errors.Count);
			Assert.Equal("bad@example.org", errors[0]["EmailTo"]);
			Assert.Equal("Mailbox unavailable", errors[0]["ErrorDescription"]);
		}
	}
}
