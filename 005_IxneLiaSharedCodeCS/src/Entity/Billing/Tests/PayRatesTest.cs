/*
 * Runs the billing manager's pay-rate calls as the manager user. It lists the managed
 * transcriptionists, then changes one transcriptionist's MT rate. A dated query must return that
 * change for today and nothing up to yesterday. Finally it raises a QA reviewer's rate and reads
 * it back.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Entity.InterceptThreshold;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService.Tests;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Billing.Tests
{
	/// <summary>
	/// The pay rates through BillingManager against the stand-in, as manager, who manages the
	/// transcriptionists of aamt and demo and the QA reviewers of aamt (mtuser, 2319).
	/// </summary>
	[TestFixture]
	public class PayRatesTest : StandInServerTest
	{
		/// <summary>
		/// Both id and account must match, so the pair picks one row; Array.Find returns null when
		/// no element matches.
		/// </summary>
		static Transcriptionist Find(Transcriptionist[] found, string id, string transAccount)
		{
			return Array.Find(found, t => t.id == id && t.transAccount == transAccount);
		}

		[Test]
		public void ReadFilterAndUpdatePayRates()
		{
			Managers.BillingManagerEnabled = true;
			StartManagers(ManagerName, ManagerPassword);
			BillingManager billing = Managers.BillingManager;
			AsynchRequestHandlerGetManagedTranscriptionistsEx managed = billing.GetManagedTranscriptionistsEx();
			managed.DoCall();
			Assert.IsNotNull(Find(managed.Result, "2500", "demo"));

			AsynchRequestHandlerMTPayRates rates = billing.GetMTPayRates();
			rates.DoCall();
			Transcriptionist mt = Find(rates.Result, "2319", "aamt");
			mt.MTRate = 0.095;
			billing.UpdateMTPayRates(new ArrayList(new object[] { mt })).DoCall();
			AsynchRequestHandlerMTPayRatesEx changedToday = billing.GetMTPayRatesEx();
			changedToday.transcptionist = "2319";
			// With from set to today, only today's changes come back, so the update above must be
			// the single result; the second query sets to yesterday instead and must find none.
			changedToday.from = DateUtil.MakeShortOracleDateString(DateTime.Today);
			changedToday.DoCall();
			Assert.AreEqual(1, changedToday.Result.Length);
			Assert.AreEqual(0.095, changedToday.Result[0].MTRate);
			AsynchRequestHandlerMTPayRatesEx changedBefore = billing.GetMTPayRatesEx();
			changedBefore.transcptionist = "2319";
			changedBefore.to = DateUtil.MakeShortOracleDateString(DateTime.Today.AddDays(-1));
			changedBefore.DoCall();
			Assert.AreEqual(0, changedBefore.Result.Length);

			AsynchRequestHandlerQAReviewerPayRates qa = billing.GetQAReviewerPayRates();
			qa.DoCall();
			QAReviewer reviewer = Array.Find(qa.Result, r => r.id == "2319");
			// Adding 0.01 to whatever is stored makes sure the update is a real change, whatever
			// earlier runs left behind.
			reviewer.QARate = reviewer.QARate + 0.01;
			billing.UpdateQAPayRates(new ArrayList(new object[] { reviewer })).DoCall();
			AsynchRequestHandlerQAReviewerPayRates again = billing.GetQAReviewerPayRates();
			again.DoCall();
			Assert.AreEqual(reviewer.QARate, Array.Find(again.Result, r => r.id == "2319").QARate);
		}
	}
}
