/*
 * Runs AsynchRequestHandler subclasses through Begin and records, in order, the events each one
 * raises, so the test can check which events fire for completion, failure and cancellation.
 */
using System;
using System.Threading;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	/// <summary>
	/// What Begin reports for each outcome, with handlers whose DoCall needs no server.
	/// </summary>
	[TestFixture]
	public class AsynchRequestHandlerOutcomeTest
	{
		/// <summary>
		/// Holds the order in which Started, Completed and Failed were raised.
		/// </summary>
		string events;

		public class AsynchRequestHandlerFail : AsynchRequestHandler
		{
			override public void DoCall()
			{
				// Any exception other than RequestCancelledException makes Run record it and end
				// in Failed.
				throw new IdDoesNotExistException();
			}
		}

		/// <summary>
		/// Stops cooperatively, as the compound handlers do between remote calls.
		/// </summary>
		public class AsynchRequestHandlerUntilCancelled : AsynchRequestHandler
		{
			override public void DoCall()
			{
				// Loops until Cancel sets Cancelling, then throws as a cancelled remote call
				// would; Run turns this into Cancelled and raises Completed.
				while (Status != Statuses.Cancelling)
					Thread.Sleep(10);
				throw new RequestCancelledException();
			}
		}

		/// <summary>
		/// The handlers are attached before Begin, so Started, which is raised on the worker
		/// thread, cannot be missed.
		/// </summary>
		private void Run(AsynchRequestHandler ah, bool cancel)
		{
			events = "";
			ah.Started += delegate(object o, EventArgs e) { events += "Started "; };
			ah.Completed += delegate(object o, EventArgs e) { events += "Completed "; };
			ah.Failed += delegate(object o, EventArgs e) { events += "Failed "; };
			ah.Begin();
			if (cancel)
				ah.Cancel();
			ah.WaitForRequestToComplete();
		}

		[Test]
		public void Completed()
		{
			AsynchRequestHandlerGetPhysician ah = new AsynchRequestHandlerGetPhysician();
			Run(ah, false);
			Assert.AreEqual("Started Completed ", events);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Completed, ah.Status);
			Assert.IsNull(ah.Exception);
		}

		[Test]
		public void Failed()
		{
			AsynchRequestHandlerFail ah = new AsynchRequestHandlerFail();
			Run(ah, false);
			Assert.AreEqual("Started Failed ", events);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Failed, ah.Status);
			Assert.AreEqual(typeof(IdDoesNotExistException), ah.Exception.GetType());
			Assert.IsFalse(ah.IsCancelled);
		}

		[Test]
		public void Cancelled()
		{
			AsynchRequestHandlerUntilCancelled ah = new AsynchRequestHandlerUntilCancelled();
			Run(ah, true);
			// A cancelled request raises Completed, not Failed; only Status and IsCancelled tell
			// it apart from a normal completion.
			Assert.AreEqual("Started Completed ", events);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Cancelled, ah.Status);
			Assert.IsNull(ah.Exception);
			Assert.IsTrue(ah.IsCancelled);
		}
	}
}
