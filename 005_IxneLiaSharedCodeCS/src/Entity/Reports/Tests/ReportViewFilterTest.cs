/*
 * Tests ReportViewFilter, which decides whether a report passes its account, physician and
 * transcriptionist filters. IsMatch adds filters one at a time to a single report, showing that
 * empty filters accept everything and that one failing filter rejects the report. Clone checks
 * that the copy holds the same entries and that its account list can change without changing the
 * original's. SetUp gives each test a fresh report and filter.
 */
using System ;
using IxneLia.SharedCodeCS.Util ;
using NUnit.Framework ;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	[TestFixture]
	public class ReportViewFilterTest
	{
		private SuperReport			sr ;
		private Report				r ;
		private ReportViewFilter	rvf ;

		[Test]
		public void IsMatch()
		{
			// Empty filters match reports.
			bool matched = rvf.IsMatch(sr) ;
			Assert.IsTrue(matched) ;

			rvf.AccountFilter.Add("aamt", "aamt") ;
			sr.report.transAccount = "aamt" ;
			matched = rvf.IsMatch(sr) ;
			Assert.IsTrue(matched) ;

			rvf.MDFilter.Add("1", "Joe Schmoe") ;
			sr.report.dictating = new Physician() ;
			sr.report.dictating.id = "1" ;
			matched = rvf.IsMatch(sr) ;
			Assert.IsTrue(matched) ;

			// All three filters now hold the report's own values, so the match still succeeds.
			rvf.MTFilter.Add("1000", "Ruby Tuesday") ;
			sr.report.transcriptionist = new Transcriptionist() ;
			sr.report.transcriptionist.id = "1000" ;
			matched = rvf.IsMatch(sr) ;
			Assert.IsTrue(matched) ;

			rvf.MTFilter.Clear() ;
			// The label is the same but the key changes from "1000" to "1001", so the
			// transcriptionist check fails and the whole match fails, which shows matching is by
			// key.
			rvf.MTFilter.Add("1001", "Ruby Tuesday") ;
			matched = rvf.IsMatch(sr) ;
			Assert.IsFalse(matched) ;
		}

		[Test]
		public void Clone()
		{
			rvf.AccountFilter.Add("aamt", "aamt") ;
			rvf.MDFilter.Add("1", "Joe Schmoe") ;
			rvf.MTFilter.Add("1000", "Ruby Tuesday") ;

			ReportViewFilter clone = (ReportViewFilter) rvf.Clone() ;

			Assert.AreEqual(rvf.AccountFilter.Count, clone.AccountFilter.Count) ;
			Assert.IsTrue(clone.AccountFilter.Contains("aamt")) ;
			// Adding to the clone and then checking the original shows the clone's account list is
			// a separate collection.
			clone.AccountFilter.Add("demo", "demo") ;
			Assert.IsTrue(clone.AccountFilter.Contains("demo")) ;
			Assert.IsFalse(rvf.AccountFilter.Contains("demo")) ;

			Assert.AreEqual(rvf.MDFilter.Count, clone.MDFilter.Count) ;
			Assert.IsTrue(clone.MDFilter.Contains("1")) ;

			Assert.AreEqual(rvf.MTFilter.Count, clone.MTFilter.Count) ;
			Assert.IsTrue(clone.MTFilter.Contains("1000")) ;
		}

		[SetUp]
		public void SetUp()
		{
			r = new Report() ;
			sr = new SuperReport(r) ;
			rvf = new ReportViewFilter() ;
		}
	}
}
