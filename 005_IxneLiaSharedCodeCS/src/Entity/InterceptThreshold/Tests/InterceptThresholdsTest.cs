/*
 * Reads the intercept thresholds of all the manager's accounts, then narrows the query to one
 * transcriptionist and account. It raises that threshold by one and checks that the rerun query
 * returns the new value with the dictating record still filled.
 */
using System.Collections;
using IxneLia.SharedCodeCS.WebService.Tests;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.InterceptThreshold.Tests
{
	/// <summary>
	/// The intercept thresholds through InterceptManager against the stand-in, as manager, whose
	/// accounts aamt and demo hold one intercept each.
	/// </summary>
	[TestFixture]
	public class InterceptThresholdsTest : StandInServerTest
	{
		[Test]
		public void ReadAndSetThresholds()
		{
			Managers.InterceptManagerEnabled = true;
			StartManagers(ManagerName, ManagerPassword);
			InterceptManager intercepts = Managers.InterceptManager;
			AsyncRequestHandlerGetInterceptThresholds all = intercepts.GetInterceptThresholds();
			all.DoCall();
			Assert.AreEqual(2, all.Result.Length);

			AsyncRequestHandlerGetInterceptThresholds one = intercepts.GetInterceptThresholdsEx();
			one.transcptionist = "2319";
			one.transAccount = "aamt";
			one.DoCall();
			Assert.AreEqual(1, one.Result.Length);
			Intercept intercept = one.Result[0];
			// Adding one makes sure the stored value really changes; the later DoCall on the same
			// handler repeats the filtered query.
			intercept.interceptThreshold = intercept.interceptThreshold + 1;
			intercepts.SetInterceptThresholds(new ArrayList(new object[] { intercept })).DoCall();
			one.DoCall();
			Assert.AreEqual(intercept.interceptThreshold, one.Result[0].interceptThreshold);
			Assert.AreEqual("Lind", one.Result[0].dictating.lastName);
		}
	}
}
