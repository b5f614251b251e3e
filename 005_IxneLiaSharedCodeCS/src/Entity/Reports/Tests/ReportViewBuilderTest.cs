/*
 * Tests how ReportViewBuilder fills a ReportView from a list of reports under a filter, and how
 * DeltaView makes a target view match a source view. Views are keyed by the report's global id, so
 * membership checks and deltas work by those keys. Handlers hooked to the target's RowInserted and
 * RowDeleted events count the events and keep the last row each one carried, letting a test check
 * which rows changed and not only the final contents. SetUp rebuilds every view, the builder and a
 * fresh report before each test, so no state carries between tests.
 */
using System ;
using IxneLia.SharedCodeCS.Util ;
using IxneLia.SharedCodeCS.Entity.TransAccounts ;
using IxneLia.SharedCodeCS.Entity.Priorities ;
using IxneLia.SharedCodeCS.Entity.Worktypes ;
using IxneLia.SharedCodeCS.Entity.Status ;
using IxneLia.SharedCodeCS.Entity.Voices ;
using IxneLia.SharedCodeCS.ASPCodeBehind ;
using IxneLia.SharedCode2 ;
using IxneLia.SharedCodeCS.Entity.Users ;
using NUnit.Framework ;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	[TestFixture]
	public class ReportViewBuilderTest
	{
		/// <summary>
		/// Set by the event handlers to the last row reported, so a test can compare it by
		/// reference with the report it expects.
		/// </summary>
		private SuperReport srInserted = null ;
		private SuperReport srDeleted = null ;

		protected void View_RowInserted(object sender, ViewEventArgs e)
		{
			receivedRowInsertedEventCount++ ;
			// The event argument carries the row object, which in these tests is always a
			// SuperReport.
			srInserted = (SuperReport) e.o ;
		}

		protected void View_RowDeleted(object sender, ViewEventArgs e)
		{
			receivedRowDeletedEventCount++ ;
			srDeleted = (SuperReport) e.o ;
		}

		private SuperReport			sr ;
		private Report				r ;
		private ReportViewFilter	rvf ;
		private	ReportViewBuilder	rvb ;
		private KeyedList			reports ;
		private ReportView			rv ;
		private ReportView			source ;
		private ReportView			target ;
		/// <summary>
		/// Reset at the start of DeltaView_Events, since the handlers only ever add to them.
		/// </summary>
		private int					receivedRowInsertedEventCount ;
		private int					receivedRowDeletedEventCount ;

		[Test]
		public void DeltaView_Events()
		{
			receivedRowInsertedEventCount = 0 ;
			receivedRowDeletedEventCount = 0 ;

			// Only the target is observed, because DeltaView changes the target and reads the
			// source.
			target.RowInserted += new View.RowInsertedEventHandler(View_RowInserted) ;
			target.RowDeleted += new View.RowDeletedEventHandler(View_RowDeleted) ;

			SuperReport sr1 = new SuperReport(new Report()) ;

			sr1.Report.globalTelsarixReportId = "1" ;

			SuperReport sr2 = new SuperReport(new Report()) ;

			sr2.Report.globalTelsarixReportId = "2" ;

			SuperReport sr3 = new SuperReport(new Report()) ;

			sr3.Report.globalTelsarixReportId = "3" ;

			source.Add(sr1.report.globalTelsarixReportId, sr1) ;

			source.Add(sr2.report.globalTelsarixReportId, sr2) ;

			// sr2 is the same instance in both views, so DeltaView should leave it alone and raise
			// no event for it.
			target.Add(sr2.report.globalTelsarixReportId, sr2) ;

			target.Add(sr3.report.globalTelsarixReportId, sr3) ;

			// This method should add sr1, and delete sr3.
			rvb.DeltaView(source, target) ;

			// We expect 1 insertion event to happen.
			Assert.AreEqual(1, receivedRowInsertedEventCount) ;

			// Make sure that the superreport inserted is the one we expected.
			Assert.AreSame(sr1, srInserted) ;

			// We expect 1 deletion event to happen.
			Assert.AreEqual(1, receivedRowDeletedEventCount) ;

			// Make sure that the superreport deleted is the one we expected.
			Assert.AreSame(sr3, srDeleted) ;
		}

		[Test]
		public void DeltaView()
		{
			// The fields r and sr are reused for three reports; each view holds its own instance
			// once it has been added.
			r = new Report() ;
			r.globalTelsarixReportId = "1" ;
			sr = new SuperReport(r) ;
			// The views are keyed by globalTelsarixReportId, and target.Contains is looked up by those
			// same keys.
			source.Add(sr.Report.globalTelsarixReportId, sr) ;

			r = new Report() ;
			r.globalTelsarixReportId = "2" ;
			sr = new SuperReport(r) ;
			source.Add(sr.Report.globalTelsarixReportId, sr) ;

			r = new Report() ;
			r.globalTelsarixReportId = "3" ;
			sr = new SuperReport(r) ;
			target.Add(sr.Report.globalTelsarixReportId, sr) ;

			rvb.DeltaView(source, target) ;

			// Report 1 should be added, report 3 should be removed.
			Assert.AreEqual(2, target.Count) ;

			Assert.IsTrue(target.Contains("1")) ;

			Assert.IsTrue(target.Contains("2")) ;

			Assert.IsFalse(target.Contains("3")) ;
		}

		[Test]
		public void PopulateView()
		{
			// Uses the report made in SetUp; the account and ids set here are what the filters
			// below are checked against.
			sr.report.globalTelsarixReportId = "1" ;
			sr.report.transAccount = "aamt" ;
			sr.report.dictating = new Physician() ;
			sr.report.dictating.id = "1" ;
			sr.report.transcriptionist = new Transcriptionist() ;
			sr.report.transcriptionist.id = "1" ;
			reports.Add("1", sr) ;

			// With an empty filter the single report passes, so the view ends with one row.
			rvb.PopulateView(reports, rv) ;
			Assert.AreEqual(1, rv.Count) ;

			// Filters match reports.
			rv.Filter.AccountFilter.Add("aamt", "aamt") ;
			rv.Filter.MDFilter.Add("1", "Alan Brook") ;
			rv.Filter.MTFilter.Add("1", "Ella Stone") ;
			// The view is cleared before each rebuild so the count reflects only the current
			// filter, not rows left from the previous run.
			rv.Clear() ;
			rvb.PopulateView(reports, rv) ;
			Assert.AreEqual(1, rv.Count) ;

			// Filters dont match reports.
			rv.Filter.AccountFilter.Clear() ;
			// Replacing the account key with "aamt2" makes the account check fail, so the report
			// is excluded even though the physician and transcriptionist filters still match.
			rv.Filter.AccountFilter.Add("aamt2", "aamt2") ;
			rv.Clear() ;
			rvb.PopulateView(reports, rv) ;
			Assert.AreEqual(0, rv.Count) ;
		}

		[SetUp]
		public void SetUp()
		{
			source = new ReportView() ;
			target = new ReportView() ;
			rvb = new ReportViewBuilder() ;
			reports = new KeyedList() ;
			rvf = new ReportViewFilter() ;
			// rv is built around rvf, and PopulateView reaches the filter through rv.Filter.
			rv = new ReportView(rvf) ;
			r = new Report() ;
			sr = new SuperReport(r) ;
		}
	}
}
