/*
 * Two tests drive reports through the QA actions as reviewer 3101 (Me). Each action goes through
 * Run on its own connection and is then checked both on the server (OnServer, Found) and in the
 * manager's QA views. The first test takes a pool report through selection, return, assignment and
 * completion, and a completed report through rejection and back. The second reopens report 6204
 * after each SendTo back to Me and submits it in a different way each time. Every step relies on
 * the server state the step before left, so their order matters.
 */
using System.IO;
using IxneLia.SharedCodeCS.Entity.Score;
using IxneLia.SharedCodeCS.WebService;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// The QA work flow: each action changes the report on the server and the QA views, which the
	/// handlers grind again from the server's QA lists.
	/// </summary>
	[TestFixture]
	public class ReportQAJobTest : ReportJobTest
	{
		[Test]
		public void QAPool_AndQAManagement()
		{
			Start();
			// Both reports come from the same voice. The tags tell them apart later, because Found
			// searches by tag and asserts exactly one match.
			SuperReport x = FromTemplate(Voice("6100004"), false), z = FromTemplate(Voice("6100004"), false);
			x.ReportEx.tag = "qa pool";
			z.ReportEx.tag = "qa rejected";
			AsynchRequestHandlerSubmitToQaPoolSync toPool = new AsynchRequestHandlerSubmitToQaPoolSync();
			// This handler is given the ReportManager and the voice view; afterwards the submitted
			// report is no longer among the voice's local reports.
			toPool.superReportsToSubmit = List(x);
			toPool.ReportManager = Reports;
			toPool.VoiceView = Managers.VoiceManager.SelectedView;
			Run(toPool);
			// The report ID comes from the server on submission, so it is recovered by tag and
			// used for every later step.
			string id = Found("qa pool").globalTelsarixReportId;
			Assert.IsTrue(Reports.QAPoolView.Contains(id));
			Assert.IsTrue(Reports.QAMySubmissionsView.Contains(id));
			Assert.IsFalse(Voice("6100004").LocalSuperReports.Contains(x));

			// QA management rejects a finished report and gives it to a reviewer; its views are ground again.
			AsynchRequestHandlerSubmitAsCompleteSync complete = new AsynchRequestHandlerSubmitAsCompleteSync();
			complete.superReportsToSubmit = List(z);
			complete.ReportManager = Reports;
			Run(complete);
			string rejected = Found("qa rejected").globalTelsarixReportId;
			Assert.IsFalse(Reports.QAByStatusReviewView.Contains(id));
			AsynchRequestHandlerRejectReport reject = new AsynchRequestHandlerRejectReport();
			// Named makes a bare SuperReport holding only the ID and the account, and that is all
			// this handler is given.
			reject.superReportsToReject = List(Named(rejected));
			reject.reason = "Wrong patient";
			Run(reject);
			Assert.AreEqual("Rejected", OnServer(rejected).status);
			Assert.IsTrue(Reports.QAByStatusReviewView.Contains(id));
			AsynchRequestHandlerSendQAReviewerRejectReport review = new AsynchRequestHandlerSendQAReviewerRejectReport();
			review.superReportsToSubmit = List(Named(rejected));
			review.QaUserId = Me;
			Run(review);
			// After being sent to Me, the report is in the inbox with QATypeIndicator 3.
			Assert.AreEqual(3, ((SuperReport)Reports.QAReviewerInboxView[rejected]).ReportEx.QATypeIndicator);
			AsynchRequestHandlerMarkAsInCompleteSync incomplete = new AsynchRequestHandlerMarkAsInCompleteSync();
			incomplete.superReportsToSubmit = List(Named(rejected));
			Run(incomplete);
			Assert.AreEqual("Incomplete", OnServer(rejected).status);
			Assert.IsFalse(Reports.QAReviewerInboxView.Contains(rejected));

			AsynchRequestHandlerSelectForQaSync select = new AsynchRequestHandlerSelectForQaSync();
			// Selection takes the SuperReport that the pool view holds, not a Named one.
			select.superReportsToSelect = List((SuperReport)Reports.QAPoolView[id]);
			Run(select);
			Assert.IsTrue(Reports.QAReviewerInboxView.Contains(id));
			Assert.IsFalse(Reports.QAPoolView.Contains(id));
			AsynchRequestHandlerReturnToQAPoolSync back = new AsynchRequestHandlerReturnToQAPoolSync();
			back.superReportsToSubmit = List(Named(id));
			Run(back);
			Assert.IsTrue(Reports.QAPoolView.Contains(id));
			AsynchRequestHandlerAssignToQaUserSync assign = new AsynchRequestHandlerAssignToQaUserSync();
			assign.superReportsToSubmit = List(Named(id));
			assign.QaUserId = OtherReviewer;
			Run(assign);
			// Once it is assigned to the other reviewer, the report leaves both the pool and Me's
			// inbox, and the server names 3102 as its current reviewer.
			Assert.IsFalse(Reports.QAPoolView.Contains(id) || Reports.QAReviewerInboxView.Contains(id));
			Assert.AreEqual(OtherReviewer.ToString(), OnServer(id).currentQAReviewer.id);
			// SendTo puts the report back into Me's inbox so that MarkAsComplete has it to act on.
			SendTo(Me, id);
			Assert.IsTrue(Reports.QAReviewerInboxView.Contains(id));
			AsynchRequestHandlerMarkAsCompleteSync done = new AsynchRequestHandlerMarkAsCompleteSync();
			done.superReportsToSubmit = List(Named(id));
			Run(done);
			Assert.AreEqual("Unsigned", OnServer(id).status);
			Assert.IsFalse(Reports.QAReviewerInboxView.Contains(id));
		}

		/// <summary>
		/// Sends the named report to the given QA user on its own connection. The tests use it to
		/// bring a report back to Me.
		/// </summary>
		void SendTo(int reviewer, string id)
		{
			AsynchRequestHandlerSendToQaUserSync send = new AsynchRequestHandlerSendToQaUserSync();
			send.superReportsToSubmit = List(Named(id));
			send.QaUserId = reviewer;
			Run(send);
		}

		[Test]
		public void Reviewer_SendsReportsOn()
		{
			Start();
			// Open also records the .score and .report copies in LocalReports, which the base
			// class deletes at teardown.
			SuperReport sr = Open("6204");
			AsynchRequestHandlerSubmitToQaUserWithoutScoreSync withoutScore = new AsynchRequestHandlerSubmitToQaUserWithoutScoreSync();
			withoutScore.superReportsToSubmit = List(sr);
			withoutScore.ReportManager = Reports;
			withoutScore.QaUser = OtherReviewer;
			Run(withoutScore);
			Assert.AreEqual(OtherReviewer.ToString(), OnServer("6204").currentQAReviewer.id);
			// Submitting without a score card to the other reviewer removes the local Word
			// document and drops 6204 from Me's inbox.
			Assert.IsFalse(File.Exists(sr.WordDocumentFilename));
			Assert.IsFalse(Reports.QAReviewerInboxView.Contains("6204"));

			SendTo(Me, "6204");
			sr = Open("6204");
			ScoreCardManger cards = ScoreCardManger.GetScoreCardManger();
			// The card is loaded under the document's file name without extension, the same name
			// Open used for the .score copy.
			cards.Load(Path.GetFileNameWithoutExtension(sr.WordDocumentFilename));
			cards.ssCurrent.Major_FOR = 1;
			cards.FinishCurrent();
			AsynchRequestHandlerSubmitToQaUserwithScoreCardSync withScore = new AsynchRequestHandlerSubmitToQaUserwithScoreCardSync();
			withScore.superReportsToSubmit = List(sr);
			withScore.ReportManager = Reports;
			withScore.QaUser = OtherReviewer;
			Run(withScore);
			// The card is read straight from a new TransWrapper under 6304, and it must hold the
			// Major_FOR of 1 set above.
			Assert.AreEqual(1, new SuperScoreCard(new TransWrapper().getReportCurrentScorecard(6304)).Major_FOR);

			// Back to the transcriptionist: with the reviewer's edits, and as it is.
			SendTo(Me, "6204");
			sr = Open("6204");
			// The bookmark edit is saved before the submission, so the server's copy of the
			// document must contain "Reed Jr.".
			Reports.WordController.setDocumentBookmarks(sr.WordDocumentFilename, new System.Collections.Hashtable { { "PATIENT_LASTNAME", "Reed Jr." } });
			Reports.WordController.saveDocument(sr.WordDocumentFilename, true);
			AsynchRequestHandlerSubmitToMtSync edited = new AsynchRequestHandlerSubmitToMtSync();
			edited.superReportsToSubmit = List(sr);
			edited.ReportManager = Reports;
			Run(edited);
			Assert.AreEqual("Reviewed", OnServer("6204").status);
			AsynchRequestHandlerGetReportFile file = Reports.GetReportFile("rpmt", 6204, TransWrapper.DOCUMENT_FORMAT_WORD);
			file.DoCall();
			StringAssert.Contains("Reed Jr.", System.Text.Encoding.UTF8.GetString(file.Result));
			AsynchRequestHandlerSendToMtSync unedited = new AsynchRequestHandlerSendToMtSync();
			// SendToMt is given only a Named report, so 6205 is never opened locally; it still
			// ends up Reviewed and out of the inbox.
			unedited.superReportsToSubmit = List(Named("6205"));
			unedited.MTUserId = Me;
			Run(unedited);
			Assert.AreEqual("Reviewed", OnServer("6205").status);
			Assert.IsFalse(Reports.QAReviewerInboxView.Contains("6205"));
		}
	}
}
