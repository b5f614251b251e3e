/*
 * NUnit tests that drive local reports end to end through ReportManager. They create a report from
 * a template for a voice and reload the store after the managers are destroyed. They also submit
 * through the synchronous handlers and let the running submitter send flagged reports. Each
 * submission test checks both sides: the local file, the LocalReports entry and the voice's link
 * are gone, and the server shows the expected status and, where fetched, the same bytes.
 */
using System;
using System.Collections;
using System.IO;
using IxneLia.SharedCodeCS.Entity.Score;
using IxneLia.SharedCodeCS.Entity.Voices;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// Local reports in the Word stand-in: made from the server's template, kept across a restart,
	/// submitted.
	/// </summary>
	[TestFixture]
	public class LocalReportJobsTest : ReportJobTest
	{
		[Test]
		public void CreateLocalReport_FromTemplateForAVoice()
		{
			Start();
			SuperVoice voice = Voice("6100001");
			SuperReport sr = FromTemplate(voice, true);
			Assert.IsTrue(Reports.WordController.documentOpen(sr.WordDocumentFilename));
			Hashtable bookmarks = Reports.WordController.getDocumentBookmarks(sr.WordDocumentFilename);
			// The template's bookmarks and custom properties are filled from the voice: job number
			// 6100001 and physician P600.
			Assert.AreEqual("6100001", bookmarks["DICT_JOB_NUM"]);
			Assert.AreEqual("(findings)", bookmarks["BODY"]);
			Hashtable properties = Reports.WordController.getCustomProperties(sr.WordDocumentFilename);
			Assert.AreEqual("6100001", properties["JobNum"]);
			Assert.AreEqual("P600", properties["DictPhysicianId"]);
			Assert.IsTrue(Reports.LocalReports.Contains(sr));
			Assert.IsTrue(voice.LocalSuperReports.Contains(sr));

			// A QA reviewer of a scoring account opening a report under review gets its score card.
			SuperReport reviewed = Open("6201");
			Assert.IsTrue(Reports.LocalReports.Contains(reviewed));
			// The score card is loaded from the same path as the report document.
			ScoreCard card = SuperScoreCard.Load(reviewed.WordDocumentFilename).ScoreCard;
			Assert.AreEqual(6301, card.transID);
			Assert.AreEqual(2, card.QAType, "an intercept gets its intercept score card");
			Assert.AreEqual(Me.ToString(), card.QAEditor);
		}

		[Test]
		public void LocalReports_AcrossARestart()
		{
			Start();
			string document = FromTemplate(Voice("6100002"), false).WordDocumentFilename;
			// Destroying the managers closes open documents and stops work, but the report file
			// stays on disk; the reload below depends on that.
			Managers.Destroy();
			string corrupt = Path.Combine(ReportDirectory, "corrupt.doc");
			// A file in the report directory whose QAType is not a number. On reload it must be
			// listed in Corrupt and left out of the report count.
			File.WriteAllText(corrupt, "<Document><Property Name=\"QAType\">high</Property></Document>");

			Start();
			CollectionAssert.AreEqual(new string[] { corrupt }, Corrupt);
			// Only the real report survives the reload, and it is linked to its voice again.
			Assert.AreEqual(1, Reports.LocalReports.Count);
			SuperReport sr = (SuperReport)Reports.LocalReports[0];
			Assert.AreEqual(document, sr.WordDocumentFilename);
			Assert.IsTrue(Voice("6100002").LocalSuperReports.Contains(sr));

			Reports.LocalReports.OpenDocument(sr);
			Assert.IsTrue(Reports.WordController.documentOpen(document));
			Reports.LocalReports.SaveAndClose(sr);
			Assert.IsFalse(Reports.WordController.documentOpen(document));
			// Flagging sets ReadyForSubmit. Delete then removes the file, the store entry and the
			// voice's link.
			Reports.LocalReports.FlagForSubmit(sr);
			Assert.AreEqual(SuperReport.SubmissionStates.ReadyForSubmit, sr.SubmissionState);
			Reports.LocalReports.Delete(sr, Managers.VoiceManager.SelectedView);
			Assert.IsFalse(File.Exists(document));
			Assert.AreEqual(0, Reports.LocalReports.Count);
			Assert.IsFalse(Voice("6100002").LocalSuperReports.Contains(sr));
		}

		[Test]
		public void Submit_CompleteIncompleteAsCompleteAsIncomplete()
		{
			Start();
			SuperVoice voice = Voice("6100003");
			SuperReport[] sent = new SuperReport[4];
			// Four reports, each tagged so that it can be found on the server afterwards.
			string[] tags = { "complete", "incomplete", "as complete", "as incomplete" };
			for (int i = 0; i < 4; i++)
			{
				sent[i] = FromTemplate(voice, false);
				sent[i].ReportEx.tag = "submit " + tags[i];
			}
			// Report 0's bytes are read now because submission deletes the file; they are compared
			// with what the server returns.
			byte[] document = File.ReadAllBytes(sent[0].WordDocumentFilename);
			// Only report 1 is marked Incomplete. The plain submit handler sends report 0 as
			// Unsigned and report 1 as Incomplete, while the as-complete and as-incomplete
			// handlers set the status whatever the report's own status is.
			sent[1].SubmissionStatus = SuperReport.SubmissionStatuses.Incomplete;
			AsynchRequestHandlerSubmitReportsSync submit = new AsynchRequestHandlerSubmitReportsSync();
			submit.superReportsToSubmit = List(sent[0], sent[1]);
			submit.ReportManager = Reports;
			submit.VoiceView = Managers.VoiceManager.SelectedView;
			Run(submit);
			AsynchRequestHandlerSubmitAsCompleteSync asComplete = new AsynchRequestHandlerSubmitAsCompleteSync();
			asComplete.superReportsToSubmit = List(sent[2]);
			asComplete.ReportManager = Reports;
			Run(asComplete);
			AsynchRequestHandlerSubmitAsInCompleteSync asIncomplete = new AsynchRequestHandlerSubmitAsInCompleteSync();
			asIncomplete.superReportsToSubmit = List(sent[3]);
			asIncomplete.ReportManager = Reports;
			Run(asIncomplete);

			string[] statuses = { "Unsigned", "Incomplete", "Unsigned", "Incomplete" };
			for (int i = 0; i < 4; i++)
			{
				Assert.AreEqual(statuses[i], Found("submit " + tags[i]).status, tags[i]);
				Assert.IsFalse(File.Exists(sent[i].WordDocumentFilename));
				Assert.IsFalse(Reports.LocalReports.Contains(sent[i]));
			}
			Assert.IsFalse(voice.LocalSuperReports.Contains(sent[0]));
			// Format 0 from account rpmt. The id comes back from the search as a string, so it is
			// converted.
			AsynchRequestHandlerGetReportFile file = Reports.GetReportFile("rpmt", Convert.ToInt32(Found("submit complete").id), 0);
			file.DoCall();
			Assert.AreEqual(document, file.Result);
		}

		[Test]
		public void Submit_OverTheSizeLimit_Refused()
		{
			Start();
			SuperReport big = FromTemplate(Voice("6100003"), false);
			// 179200 spaces is 175 × 1024 bytes, so the file now exceeds the 175 KB limit whatever
			// its original size.
			File.AppendAllText(big.WordDocumentFilename, new string(' ', 179200));
			AsynchRequestHandlerSubmitAsCompleteSync submit = new AsynchRequestHandlerSubmitAsCompleteSync();
			submit.superReportsToSubmit = List(big);
			submit.ReportManager = Reports;
			Exception refused = Assert.Throws<Exception>(delegate { Run(submit); });
			StringAssert.Contains("larger than maximum size of 175 KB", refused.Message);
			// A refused submit counts one failure and keeps the report in the store.
			Assert.AreEqual(1, big.SubmissionFailureCount);
			Assert.IsTrue(Reports.LocalReports.Contains(big));
		}

		[Test]
		public void Submitter_SendsFlaggedReports()
		{
			Start();
			SuperVoice voice = Voice("6100003");
			SuperReport complete = FromTemplate(voice, false), incomplete = FromTemplate(voice, false);
			complete.ReportEx.tag = "submitter complete";
			incomplete.ReportEx.tag = "submitter incomplete";
			incomplete.SubmissionStatus = SuperReport.SubmissionStatuses.Incomplete;
			Reports.LocalReports.FlagForSubmit(complete);
			Reports.LocalReports.FlagForSubmit(incomplete);
			byte[] document = File.ReadAllBytes(complete.WordDocumentFilename);

			Reports.Start();
			// The submitter works on its own, so the test polls until the store is empty.
			WaitFor(delegate { return Reports.LocalReports.Count == 0; });
			Assert.AreEqual(0, Reports.LocalReports.Count);
			Assert.IsFalse(File.Exists(complete.WordDocumentFilename) || File.Exists(incomplete.WordDocumentFilename));
			Assert.IsFalse(voice.LocalSuperReports.Contains(complete) || voice.LocalSuperReports.Contains(incomplete));
			Assert.AreEqual("Unsigned", Found("submitter complete").status);
			Assert.AreEqual("Incomplete", Found("submitter incomplete").status);
			AsynchRequestHandlerGetReportFile file = Reports.GetReportFile("rpmt", Convert.ToInt32(Found("submitter complete").id), 0);
			file.DoCall();
			Assert.AreEqual(document, file.Result);
		}

		[Test]
		public void Submitter_OverTheSizeLimit_KeptAndCounted()
		{
			Start();
			SuperReport big = FromTemplate(Voice("6100003"), false);
			Reports.LocalReports.FlagForSubmit(big);
			// The report is flagged first and enlarged afterwards, so the submitter picks up the
			// oversized file.
			File.AppendAllText(big.WordDocumentFilename, new string(' ', 179200));

			Reports.Start();
			// The submitter records the failure on the report instead of throwing, and the file
			// and the store entry stay in place.
			WaitFor(delegate { return big.SubmissionFailureCount > 0; });
			Assert.Greater(big.SubmissionFailureCount, 0);
			StringAssert.Contains("larger than maximum size of 175 KB", big.SubmissionMessage);
			Assert.IsTrue(File.Exists(big.WordDocumentFilename));
			Assert.IsTrue(Reports.LocalReports.Contains(big));
		}
	}
}
