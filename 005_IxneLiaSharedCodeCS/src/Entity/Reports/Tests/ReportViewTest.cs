/*
 * Tests the ReportView methods that list the distinct accounts, dictating physicians and
 * transcriptionists across the reports the view holds. SetUp loads three reports in which the
 * first two share every value and the third differs in each, so every list should shrink from
 * three entries to two. Each getter returns a KeyedList keyed by the value, which the tests check
 * with Contains.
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
	public class ReportViewTest
	{
		private ReportView rv ;

		[Test]
		public void GetAccounts()
		{
			KeyedList accounts = rv.GetAccounts() ;
			// Worked case: the accounts aamt, aamt and aamt2 collapse to two keys.
			Assert.AreEqual(2, accounts.Count) ;
			Assert.IsTrue(accounts.Contains("aamt")) ;
			Assert.IsTrue(accounts.Contains("aamt2")) ;
		}

		[Test]
		public void GetDictatingPhysicians()
		{
			// The list is keyed by physician id: ids 1, 1 and 12 give the keys "1" and "12".
			KeyedList physicians = rv.GetDictatingPhysicians() ;
			Assert.AreEqual(2, physicians.Count) ;
			Assert.IsTrue(physicians.Contains("1")) ;
			Assert.IsTrue(physicians.Contains("12")) ;
		}

		[Test]
		public void GetTranscriptionists()
		{
			KeyedList transcriptionsits = rv.GetTranscriptionists() ;
			Assert.AreEqual(2, transcriptionsits.Count) ;
			// Ids 100, 100 and 1002 give two keys.
			Assert.IsTrue(transcriptionsits.Contains("100")) ;
			Assert.IsTrue(transcriptionsits.Contains("1002")) ;
		}

		[SetUp]
		public void SetUp()
		{
			rv = new ReportView() ;
			SuperReport sr ;

			Report r1 = new Report() ;
			r1.id = "1" ;
			r1.transAccount = "aamt" ;
			r1.dictating = new Physician() ;
			r1.dictating.id = "1" ;
			r1.transcriptionist = new Transcriptionist() ;
			r1.transcriptionist.id = "100" ;
			sr = new SuperReport(r1) ;
			// The view is keyed by each report's id here, which differs between the three reports,
			// so all three rows are stored even where their other values repeat.
			rv.Add(sr.Report.id, sr) ;

			Report r2 = new Report() ;
			r2.id = "2" ;
			r2.transAccount = "aamt" ; 
			r2.dictating = new Physician() ;
			r2.dictating.id = "1" ;
			r2.transcriptionist = new Transcriptionist() ;
			r2.transcriptionist.id = "100" ;
			sr = new SuperReport(r2) ;
			rv.Add(sr.Report.id, sr) ;

			Report r3 = new Report() ;
			r3.id = "3" ;
			r3.transAccount = "aamt2" ; 
			r3.dictating = new Physician() ;
			r3.dictating.id = "12" ;
			r3.transcriptionist = new Transcriptionist() ;
			r3.transcriptionist.id = "1002" ;
			sr = new SuperReport(r3) ;
			rv.Add(sr.Report.id, sr) ;
		}
	}
}
