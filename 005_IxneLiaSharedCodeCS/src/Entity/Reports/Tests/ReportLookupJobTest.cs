/*
 * Searches unsigned rpmt reports by trans ID and expects one hit, owned by the signed-in user. It
 * reaches the same report again through its voice, then reads its Word bytes, routing slips,
 * notes, request notes and rejection notes from the server. It also reads productivity and the
 * reviewer lists. Handlers that the manager has no factory for go through Run on a connection of
 * their own. The report is deleted at the end, so every lookup must come before that.
 */
using System.Text;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// Reports looked up on the server (report 6202 of rpmt, which only this test changes) and the
	/// QA reviewers to send reports to.
	/// </summary>
	[TestFixture]
	public class ReportLookupJobTest : ReportJobTest
	{
		[Test]
		public void LookUpReports()
		{
			Start();
			// The criteria narrow the search to unsigned reports of rpmt with trans ID 6302;
			// exactly one must match, and its UserId must be Me (3101).
			ReportSearchCriteria criteria = new ReportSearchCriteria();
			criteria.searchAccounts = new string[] { "rpmt" };
			criteria.unsignedSearchStatus = "on";
			criteria.transId = "6302";
			AsynchRequestHandlerSearchReports search = Reports.SearchReports(criteria);
			search.DoCall();
			Assert.AreEqual(1, search.Result.Count);
			SuperReport sr = (SuperReport)search.Result[0];
			Assert.AreEqual(Me, sr.UserId);
			AsynchRequestHandlerGetReportsByVoiceId byVoice = Reports.GetReportsByVoiceId("6100009");
			byVoice.DoCall();
			Assert.AreEqual("6202", ((SuperReport)byVoice.Result[0]).ReportEx.id);
			AsynchRequestHandlerGetReportInformationAndFile file = Reports.GetReportInformationAndFile(sr, TransWrapper.DOCUMENT_FORMAT_WORD);
			file.DoCall();
			// The document arrives as raw bytes. Decoding them as UTF-8 is only a way to look for
			// a known phrase in them.
			StringAssert.Contains("no complications", Encoding.UTF8.GetString(file.Result.WordDocumentUnsavedBytes));
			AsynchRequestHandlerGetReportRoutingSlips slips = Reports.GetReportRoutingSlips(sr);
			slips.DoCall();
			Assert.AreEqual("P601", ((RoutingSlip)slips.Result[0]).physician.id);

			ReportNote note = new ReportNote();
			note.note = "Called the office about the dosage";
			// The new note is read back from the server as the last entry of reportNotes, and the
			// server records the signed-in user as its principal.
			AsynchRequestHandlerAddReportNote add = Reports.AddReportNote(sr, note, 1);
			add.DoCall();
			Assert.AreEqual("rptqa", add.Result.principal);
			ReportNote[] notes = OnServer("6202").reportNotes;
			Assert.AreEqual(note.note, notes[notes.Length - 1].note);
			// Run gives this handler a new TransWrapper before DoCall, because no manager factory
			// sets one.
			AsynchRequestHandlerGetReportRequestMTNotes request = new AsynchRequestHandlerGetReportRequestMTNotes();
			request.report = sr.ReportEx;
			Assert.AreEqual("Please check the drug names", Run(request).MTNotes);
			AsynchRequestHandlerGetReportRejectQAManagementNotes rejection = new AsynchRequestHandlerGetReportRejectQAManagementNotes();
			rejection.report = sr.ReportEx;
			Assert.AreEqual("Dosage units missing", Run(rejection).QAManagementNotes);

			AsynchRequestHandlerGetMyProductivity productivity = Reports.GetMyProductivity(new ProductivitySearchCriteria());
			productivity.DoCall();
			StringAssert.StartsWith("rpmt: ", productivity.Result);
			AsynchRequestHandlerGetAvailableQAReviewers available = new AsynchRequestHandlerGetAvailableQAReviewers();
			available.transAccount = Managers.TransAccountManager.GetTransAccount("rpmt").TransAccount;
			// AreEquivalent ignores order, so the keys must be exactly "3101" and "3102", with no
			// others.
			CollectionAssert.AreEquivalent(new string[] { "3101", "3102" }, Run(available).Result.Keys);
			CollectionAssert.AreEquivalent(new string[] { "3101", "3102" }, Run(new AsynchRequestHandlerGetManagedQaReviewers()).Result.Keys);

			// The deletion comes last, after every other use of the report; afterwards OnServer
			// throws IdDoesNotExistException.
			Reports.DeleteReport(sr).DoCall();
			Assert.Throws<IdDoesNotExistException>(delegate { OnServer("6202"); });
		}
	}
}
