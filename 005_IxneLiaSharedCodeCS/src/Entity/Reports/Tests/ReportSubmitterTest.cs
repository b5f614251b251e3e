/*
 * Tests ReportSubmitter by wiring a LocalReports list and a VoiceView into it by hand rather than
 * through any setup of its own. The two submit tests share one path: empty a temporary report
 * directory, copy one test document into it, load that directory into LocalReports, mark the
 * loaded report ReadyForSubmit, Start the submitter, then poll the list until it shrinks or five
 * one-second waits pass. Each test is preceded by SetUp, which kills running Word instances and
 * re-initializes the managers. Managers are destroyed once after the whole fixture.
 */
using System.IO ;
using IxneLia.SharedCode2 ;
using IxneLia.WordController2 ;
using IxneLia.SharedCodeCS.Entity.Status ;
using IxneLia.SharedCode2 ;
using IxneLia.SharedCodeCS.Util ;
using IxneLia.SharedCode2 ;
using IxneLia.SharedCodeCS.Entity.Voices ;
using IxneLia.SharedCodeCS.Entity.Voices ;
using IxneLia.SharedCode2 ;
using NUnit.Framework ;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// Tests for ReportSubmitter; the submit tests log in with the IxneLiaTest credentials and move
	/// real files through a temporary report directory.
	/// </summary>
	[TestFixture]
	public class ReportSubmitterTest : IxneLiaTest
	{
		[Test]
		public void RemoveReportFromVoiceLocalReports()
		{
			// Needs no managers or login, since it only checks the in-memory link between a report
			// and the voice that lists it.
			ReportSubmitter reportSubmitter = new ReportSubmitter() ;

			reportSubmitter.localReports = new LocalReports() ;

			reportSubmitter.VoiceView = new VoiceView() ;

			SuperReport superReport = new SuperReport() ;

			SuperVoice voice = new SuperVoice() ;

			// The voice is registered in the submitter's VoiceView so
			// RemoveReportFromVoiceLocalReports can reach it; the key "1" is arbitrary here.
			reportSubmitter.VoiceView.Add("1", voice) ;

			// The same SuperReport instance goes into both the voice's list and the submitter's
			// list, so the removal can find it in each.
			voice.LocalSuperReports.Add(superReport) ;

			reportSubmitter.LocalReports.Add(superReport) ;

			Assert.AreEqual(1, voice.LocalSuperReports.Count) ;

			reportSubmitter.RemoveReportFromVoiceLocalReports(superReport) ;

			Assert.AreEqual(0, voice.LocalSuperReports.Count) ;
		}

		[Test]
		public void SubmitReport_TooBig()
		{
			// SetUp already initialized the managers; this test initializes again and then logs
			// in, because a real submission needs an authenticated session.
			Managers.Initialize() ;

			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia) ;

			ReportSubmitter reportSubmitter = new ReportSubmitter() ;

			reportSubmitter.localReports = new LocalReports() ;

			reportSubmitter.localReports.wordController = WordControllerFactory.getWordController() ;

			// The directory is under the fixture's temporary directory, so emptying it touches no
			// real user reports.
			reportSubmitter.localReports.ReportDirectory = Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") ;

			// Emptying first means the copied file is the only document Load can find, which makes
			// LocalReports[0] that document's report.
			FileUtil.EmptyDirectory(reportSubmitter.localReports.ReportDirectory) ;

			reportSubmitter.VoiceView = new VoiceView() ;

			string sourceFile = Path.Combine(TestDataDirectory, @"SharedCodeCS\SubmitReportTest-2.doc") ;

			string jobFile = Path.Combine(reportSubmitter.localReports.ReportDirectory, FileUtil.GetFileName(sourceFile)) ;

			// Overwrite is true so a copy left by an earlier run cannot make File.Copy throw.
			File.Copy(sourceFile, jobFile, true) ;

			// File.Copy carries the source's attributes over; resetting them to Normal clears a
			// read-only flag that could block later writes or deletes of the copy.
			File.SetAttributes(jobFile, FileAttributes.Normal) ;

			AsynchRequestHandlerLoad call = reportSubmitter.localReports.Load() ;

			// DoCall runs the load request on this thread, so LocalReports is filled before the
			// next line indexes into it.
			call.DoCall() ;

			((SuperReport) reportSubmitter.LocalReports[0]).SubmissionState = SuperReport.SubmissionStates.ReadyForSubmit ;

			Assert.AreEqual(1, reportSubmitter.LocalReports.Count) ;

			reportSubmitter.Start() ;

			// Counts polling rounds; with one-second sleeps the loop gives up after about five
			// seconds, e.g. a rejected report keeps Count at 1 and the loop ends when
			// transferLimit reaches 5.
			int transferLimit = 0 ;

			while (reportSubmitter.LocalReports.Count > 0 && transferLimit < 5) 
			{
				transferLimit++ ;

				Log.logEvent("Waiting for report to be submitted or 5 seconds") ;

				System.Threading.Thread.Sleep(1000) ;
			}

			// Report should not be submitted because the file is too big.
			Assert.AreEqual(1, reportSubmitter.LocalReports.Count) ;

			// Make sure the failure count is greater than 0 which indicates to the user
			// an error in the report.
			Assert.IsTrue(((SuperReport) reportSubmitter.LocalReports[0]).SubmissionFailureCount > 0) ;

			// Stops the submitter's background work so it does not keep running into later tests.
			reportSubmitter.Stop() ;
		}

		[Test]
		public void SubmitReport()
		{
			Managers.Initialize() ;

			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia) ;

			ReportSubmitter reportSubmitter = new ReportSubmitter() ;

			reportSubmitter.localReports = new LocalReports() ;

			reportSubmitter.localReports.wordController = WordControllerFactory.getWordController() ;

			reportSubmitter.localReports.ReportDirectory = Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") ;

			FileUtil.EmptyDirectory(reportSubmitter.localReports.ReportDirectory) ;

			reportSubmitter.VoiceView = new VoiceView() ;

			// Uses a different test document from the too-big case; this one is expected to be
			// accepted.
			string sourceFile = Path.Combine(TestDataDirectory, @"SharedCodeCS\SubmitReportTest-1.doc") ;

			string jobFile = Path.Combine(reportSubmitter.localReports.ReportDirectory, FileUtil.GetFileName(sourceFile)) ;

			File.Copy(sourceFile, jobFile, true) ;

			File.SetAttributes(jobFile, FileAttributes.Normal) ;

			AsynchRequestHandlerLoad call = reportSubmitter.localReports.Load() ;

			call.DoCall() ;

			((SuperReport) reportSubmitter.LocalReports[0]).SubmissionState = SuperReport.SubmissionStates.ReadyForSubmit ;

			// A second, empty report is added and left NotReadyForSubmit, so the test can check
			// that only the ready report leaves the list.
			reportSubmitter.LocalReports.Add(new SuperReport()) ;

			((SuperReport) reportSubmitter.LocalReports[1]).SubmissionState = SuperReport.SubmissionStates.NotReadyForSubmit ;

			Assert.AreEqual(2, reportSubmitter.LocalReports.Count) ;

			reportSubmitter.Start() ;

			int transferLimit = 0 ;

			// Waits while more than one report remains: starting from 2, the loop ends as soon as
			// the ready report is removed, or after five rounds.
			while (reportSubmitter.LocalReports.Count > 1 && transferLimit < 5) 
			{
				transferLimit++ ;

				Log.logEvent("Waiting for report to be submitted or 5 seconds") ;

				System.Threading.Thread.Sleep(1000) ;
			}

			// Report should be submitted so only one report in local reports.
			Assert.AreEqual(1, reportSubmitter.LocalReports.Count) ;

			reportSubmitter.Stop() ;
		}

		[Test]
		[ExpectedException(typeof(IxneLia.SharedCodeCS.Util.LoggedException))]
		public void Start_LocalReportsNotSet()
		{ 
			// No localReports is assigned, so Start has nothing to submit from; the test passes
			// only if it throws LoggedException.
			ReportSubmitter reportSubmitter = new ReportSubmitter() ;

			reportSubmitter.Start() ;
		}

		[SetUp]
		public void SetUp()
		{
			// Kills leftover Word processes so a hung instance from an earlier run does not block
			// the word controller used by the submit tests.
			WordUtil.KillWordApplications() ;

			// Both managers are switched on before Initialize so that Initialize sets them up as
			// well.
			Managers.ReportManagerEnabled = true ;
			Managers.TransAccountManagerEnabled = true ;
			Managers.Initialize() ;
		}

		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
			// Runs once after every test in the fixture, releasing what the repeated Initialize
			// calls set up.
			Managers.Destroy() ;
		}
	}
}
