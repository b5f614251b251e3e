using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using IxneLia.SharedCode2;
using UpdateAgentUtil = IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgentUtil;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService.Tests;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.UI.Tests
{
	/// <summary>
	/// 005's sample host started as its Main does (splash steps, main window, exiting form and
	/// Destroy), with Word's stand-in and the transcription server stand-in, whose update list
	/// for IxneLiaApplicationSample holds 1.0.1 and 1.0.2.
	/// </summary>
	[TestFixture]
	public class SampleHostTest : StandInServerTest
	{
		/// <summary>The sample as its program runs it (that product name), installed at Version.</summary>
		internal class Sample : IxneLiaApplicationSample
		{
			public string Version;
			public ArrayList Conflicting = new ArrayList();
			public override string AppVersionImpl { get { return Version; } }
			public override ArrayList GetConflictingApplications() { return Conflicting; }
			public override string getAppName() { return "IxneLiaApplicationSample"; }
		}

		/// <summary>
		/// Runs the host; a timer on this thread notes each window's caption once, answers the
		/// update notice with the button named (No unless told), closes the main window and any message box
		/// (on the thread that shows it, as a click would). The sample names the conflicting program given.
		/// </summary>
		List<string> Run(string version, string answer = "cmdNo", string conflicting = null)
		{
			List<string> seen = new List<string>();
			Timer timer = new Timer();
			timer.Interval = 100;
			timer.Tick += delegate
			{
				foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
				{
					string name = f.GetType().Name + ":" + f.Text;
					if (!seen.Contains(name)) seen.Add(name);
					if (f is ApplicationSplash || f is FormAppExiting) continue;
					if (f.Text == "Update Available")
					{
						seen.Add(f.Controls.Find("rtbMainText", true)[0].Text.Split('\n')[0]);
						((Button)f.Controls.Find(answer, true)[0]).PerformClick();
					}
					else if (f.InvokeRequired)
						f.BeginInvoke(new MethodInvoker(f.Close));
					else
						f.Close();
				}
			};
			timer.Start();
			IxneLiaApplication.TestMode = false;
			Sample app = new Sample();
			app.Version = version;
			if (conflicting != null) app.Conflicting.Add(conflicting);
			try
			{
				IxneLiaApplication.InitializeApplication(app);
			}
			finally
			{
				timer.Dispose();
			}
			return seen;
		}

		[Test, Timeout(60000)]
		public void StartsToMainWindowAndCloses()
		{
			IxneLiaApplication.TransWrapper = null;
			List<string> seen = Run("1.0.2");
			Assert.AreEqual(new string[] { "ApplicationSplash:IxneLiaApplicationSample", "Form:IxneLiaApplicationSample" }, seen);
			Assert.IsNotNull(IxneLiaApplication.TransWrapper.ServerUrl);
			Assert.AreEqual(States.Stopped, IxneLiaApplication.ConflictingApplicationChecker.State);
			Assert.IsFalse(IxneLiaApplication.TempDirectoryCleaner.DirectoryCleanerRunning);
		}

		[Test, Timeout(60000)]
		public void UpdateWaitingShowsNoticeThenMainWindow()
		{
			List<string> seen = Run("1.0.1");
			Assert.AreEqual(new string[] { "ApplicationSplash:IxneLiaApplicationSample", "Form:Update Available",
				"A new version of the IxneLiaApplicationSample software is available. ", "Form:IxneLiaApplicationSample" }, seen);
		}

		/// <summary>
		/// Yes to the notice starts the Update Agent that UpdateAgent.xml names (a script of the
		/// test's own, noting its arguments) with the application's name and the splash's argument.
		/// </summary>
		[Test, Timeout(60000)]
		public void UpdateTakenStartsUpdateAgent()
		{
			string agent = Path.Combine(TempFolder, "UpdateAgent3.exe"), started = Path.Combine(TempFolder, "started.txt");
			File.WriteAllText(agent, "#!/bin/sh\necho \"$@\" > \"" + started + "\"\n");
			Process.Start("chmod", "+x \"" + agent + "\"").WaitForExit();
			File.WriteAllText(Path.Combine(TempFolder, "UpdateAgent.xml"),
				"<Packages><Package Name=\"UpdateAgent\" Version=\"3.0\" Path=\"" + TempFolder + "/\" /></Packages>");
			string versionInfoPath = UpdateAgentUtil.VersionInfoPath;
			UpdateAgentUtil.VersionInfoPath = TempFolder;
			try
			{
				Run("1.0.1", "cmdYes");
			}
			finally
			{
				UpdateAgentUtil.VersionInfoPath = versionInfoPath;
			}
			WaitFor(() => File.Exists(started));
			Assert.AreEqual("IxneLiaApplicationSample RegisterUpdateAgent", File.ReadAllText(started).Trim());
		}

		/// <summary>A program the sample names as conflicting is running: the splash says so and the host ends.</summary>
		[Test, Timeout(60000)]
		public void ConflictingProgramEndsStart()
		{
			string program = Path.Combine(TempFolder, "conflictsleep");
			File.Copy("/bin/sleep", program);
			Process.Start("chmod", "+x \"" + program + "\"").WaitForExit();
			Process running = Process.Start(program, "60");
			try
			{
				List<string> seen = Run("1.0.2", "cmdNo", "conflictsleep");
				CollectionAssert.Contains(seen, "MessageBoxForm:Conflicting Application");
				CollectionAssert.DoesNotContain(seen, "Form:IxneLiaApplicationSample");
			}
			finally
			{
				running.Kill();
			}
		}

		[Test, Timeout(60000)]
		public void FailingStepShowsFatalError()
		{
			Config.SetSetting("Word", "AllowWord2016", "False");
			try
			{
				List<string> seen = Run("1.0.2");
				Assert.AreEqual(new string[] { "ApplicationSplash:IxneLiaApplicationSample",
					"MessageBoxForm:MS Word Not Found", "MessageBoxForm:IxneLiaApplicationSample" }, seen);
			}
			finally
			{
				Config.SetSetting("Word", "AllowWord2016", null);
			}
		}
	}
}
