/*
 * Builds a ReportManager by hand, never started or connected, whose TransAccountManager lists aamt
 * under QA management. It sets the static Managers.userId and grinds a DownloadBatch holding one
 * rejected report and one reviewing report. The test then checks which views the reports landed
 * in. TearDown resets Managers.UserAccount, static state that would otherwise outlive the test.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// Grinds a hand-made download into a report manager that never connects, to see the
	/// rejected and QA management views built from the reports.
	/// </summary>
	[TestFixture]
	public class ReportManagerGrindTest
	{
		private SuperReport NewReport(string id, string status)
		{
			SuperReport sr = new SuperReport();
			sr.report.globalTelsarixReportId = id;
			sr.report.transAccount = "aamt";
			sr.report.status = status;
			return sr;
		}

		[Test]
		public void Grind_FillsRejectedAndByStatusViews()
		{
			ReportManager manager = new ReportManager();
			manager.transAccountManager = new TransAccountManager();
			TransAccount account = new TransAccount();
			account.name = "aamt";
			manager.transAccountManager.userRelationships.QAManagement.TransAccounts.Add("aamt", new SuperTransAccount(account));
			Managers.userId = 7;

			DownloadBatch batch = new DownloadBatch();
			SuperReport rejected = NewReport("1", SuperReport.ReportStatusRejected);
			batch.rejectedReports.Add("aamt1", rejected);
			batch.qAManagementReports.Add("aamt2", NewReport("2", SuperReport.ReportStatusReviewing));
			manager.Grind(batch);

			// The rejected view holds the very object that was put in the batch, keyed by its
			// report ID "1".
			Assert.AreSame(rejected, manager.RejectedReportsView["1"]);
			// The ground report takes its UserId from the Managers.userId set above (7).
			Assert.AreEqual(7, rejected.UserId);
			Assert.IsTrue(manager.QAByStatusReviewingView.Contains("2"));
			// Only a reviewing report was given, so the review-status view stays empty.
			Assert.AreEqual(0, manager.QAByStatusReviewView.Count);
		}

		[TearDown]
		public void TearDown()
		{
			Managers.UserAccount = null;
		}
	}
}
