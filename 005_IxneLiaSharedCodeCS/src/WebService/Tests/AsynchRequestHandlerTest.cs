/*
 * Tests the life cycle of AsynchRequestHandler by subclassing it with request bodies that wait,
 * fail, or wait and then check for a cancel. Each test calls Begin and then
 * WaitForRequestToComplete. It then asserts which of the Started, Completed and Failed events
 * fired and checks the final Status, Exception and IsCancelled. The cancel tests start a second
 * thread that sleeps 500 ms and calls Cancel on the handler stored in arhToCancel, so the cancel
 * lands while the request body is still running. The event handlers only set the boolean flags
 * that SetUp clears.
 */
using System;
using System.Threading;
using System.Xml.Serialization;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	[TestFixture]
	public class AsynchRequestHandlerTest
	{
		/// <summary>
		/// These are set by the event handlers and read after WaitForRequestToComplete returns.
		/// They are reset in SetUp because NUnit runs every test of a fixture on one instance.
		/// </summary>
		bool receivedStartedEvent = false;
		bool receivedCompletedEvent = false;
		bool receivedFailedEvent = false;

		/// <summary>
		/// This is assigned before the canceller thread starts, so delayedCancelRequest sees the
		/// handler of the current test.
		/// </summary>
		AsynchRequestHandler arhToCancel;

		public class AsynchRequestHandlerWait : AsynchRequestHandler
		{
			public int WaitTimeMillis;

			override public void DoCall()
			{
				TransWrapper.wait(WaitTimeMillis);
			}
		}

		public class AsynchRequestHandlerFail : AsynchRequestHandler
		{
			override public void DoCall()
			{
				TransWrapper.raiseException(2); // generate a IdDoesNotExistException
			}
		}

		public class AsynchRequestHandlerCompound : AsynchRequestHandler
		{
			public bool AbortedInbetweenRemoteCalls = false;

			override public void DoCall()
			{
				TransWrapper.wait(1);

				// The canceller's 500 ms timer falls inside this 2000 ms pause, so Status is
				// expected to be Cancelling when it is checked, and the second remote call is
				// skipped.
				Thread.Sleep(2000);

				if (Status == Statuses.Cancelling)
				{
					AbortedInbetweenRemoteCalls = true;
					// Core_Compound_Cancel expects this exception to end as status Cancelled with
					// a null Exception and a Completed event, not as a failure.
					throw new RequestCancelledException();
				}

				TransWrapper.wait(500);
			}
		}

		// Setup/teardown functions
		TransWrapper transWrapper;

		[SetUp]
		public void SetUp()
		{
			transWrapper = new TransWrapper();
			transWrapper.AuthenticationRequired = false;

			// reset event flags
			receivedStartedEvent = false;
			receivedCompletedEvent = false;
			receivedFailedEvent = false;
		}

		[Test]
		public void GetMyName()
		{
			AsynchRequestHandlerWait aw = new AsynchRequestHandlerWait();
			Assert.AreEqual("AsynchRequestHandlerWait", aw.GetMyName());
		}

		[Test]
		public void Core_Completed()
		{
			AsynchRequestHandlerWait ah = new AsynchRequestHandlerWait();
			ah.transWrapper = transWrapper;
			ah.WaitTimeMillis = 250;

			ah.Started += new AsynchRequestHandler.StartedEventHandler(ReceivedStartedEvent);
			ah.Completed += new AsynchRequestHandler.CompletedEventHandler(ReceivedCompletedEvent);
			ah.Failed += new AsynchRequestHandler.FailedEventHandler(ReceivedFailedEvent);

			ah.Begin();
			ah.WaitForRequestToComplete();

			Assert.IsTrue(receivedStartedEvent);
			Assert.IsTrue(receivedCompletedEvent);
			Assert.IsFalse(receivedFailedEvent);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Completed, ah.Status);
			Assert.IsNull(ah.Exception);
			Assert.IsFalse(ah.IsCancelled);
		}

		[Test]
		public void Core_Cancel()
		{
			AsynchRequestHandlerWait ah = new AsynchRequestHandlerWait();
			arhToCancel = ah;
			ah.transWrapper = transWrapper;
			// 1000 ms is longer than the canceller's 500 ms delay, so Cancel arrives while the
			// wait is still running.
			ah.WaitTimeMillis = 1000;

			ah.Started += new AsynchRequestHandler.StartedEventHandler(ReceivedStartedEvent);
			ah.Completed += new AsynchRequestHandler.CompletedEventHandler(ReceivedCompletedEvent);
			ah.Failed += new AsynchRequestHandler.FailedEventHandler(ReceivedFailedEvent);

			Thread th = new Thread(new ThreadStart(delayedCancelRequest));
			th.Start();

			ah.Begin();
			ah.WaitForRequestToComplete();

			Assert.IsTrue(receivedStartedEvent);
			// A cancelled request still raises Completed rather than Failed, as these asserts
			// require.
			Assert.IsTrue(receivedCompletedEvent);
			Assert.IsFalse(receivedFailedEvent);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Cancelled, ah.Status);
			Assert.IsNull(ah.Exception);
			Assert.IsTrue(ah.IsCancelled);
		}

		private void delayedCancelRequest()
		{
			Thread.CurrentThread.Name = "Delayed canceller";
			// The 500 ms pause gives Begin time to start the request before Cancel is called.
			Thread.Sleep(500);
			arhToCancel.Cancel();
		}

		[Test]
		public void Core_Failure()
		{
			AsynchRequestHandlerFail ah = new AsynchRequestHandlerFail();
			ah.transWrapper = transWrapper;

			ah.Started += new AsynchRequestHandler.StartedEventHandler(ReceivedStartedEvent);
			ah.Completed += new AsynchRequestHandler.CompletedEventHandler(ReceivedCompletedEvent);
			ah.Failed += new AsynchRequestHandler.FailedEventHandler(ReceivedFailedEvent);

			ah.Begin();
			ah.WaitForRequestToComplete();

			Assert.IsTrue(receivedStartedEvent);
			Assert.IsFalse(receivedCompletedEvent);
			Assert.IsTrue(receivedFailedEvent);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Failed, ah.Status);
			// The handler keeps the exception thrown by DoCall, so its concrete type can be
			// checked here.
			Assert.AreEqual(typeof(IdDoesNotExistException), ah.Exception.GetType());
			Assert.IsFalse(ah.IsCancelled);
		}

		[Test]
		public void Core_Compound_Cancel()
		{
			AsynchRequestHandlerCompound ah = new AsynchRequestHandlerCompound();
			arhToCancel = ah;
			ah.transWrapper = transWrapper;

			ah.Started += new AsynchRequestHandler.StartedEventHandler(ReceivedStartedEvent);
			ah.Completed += new AsynchRequestHandler.CompletedEventHandler(ReceivedCompletedEvent);
			ah.Failed += new AsynchRequestHandler.FailedEventHandler(ReceivedFailedEvent);

			Thread th = new Thread(new ThreadStart(delayedCancelRequest));
			th.Start();

			ah.Begin();
			ah.WaitForRequestToComplete();

			Assert.IsTrue(ah.AbortedInbetweenRemoteCalls);
			Assert.IsTrue(receivedStartedEvent);
			Assert.IsTrue(receivedCompletedEvent);
			Assert.IsFalse(receivedFailedEvent);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Cancelled, ah.Status);
			Assert.IsNull(ah.Exception);
			Assert.IsTrue(ah.IsCancelled);
		}

		[Test]
		public void Wait()
		{
			// a TransWrapper method that waits for a specified time, used for testing async GUI
			AsynchRequestHandlerWait ah = new AsynchRequestHandlerWait();
			// WaitTimeMillis is left at its default of 0 here.
			ah.transWrapper = transWrapper;
			ah.Begin();
			ah.WaitForRequestToComplete();
		}

		private void ReceivedStartedEvent(object sender, EventArgs e)
		{
			receivedStartedEvent = true;
		}

		private void ReceivedCompletedEvent(object sender, EventArgs e)
		{
			receivedCompletedEvent = true;
		}

		private void ReceivedFailedEvent(object sender, EventArgs e)
		{
			receivedFailedEvent = true;
		}
	}
}
