/*
 * NUnit fixture for EventProducer. SetUp builds a fresh producer for each test and subscribes four
 * handlers. Each handler sets its own flag and records the event's argument object. Each test
 * calls DoIt on the test thread and then asserts which events fired and whether the last argument
 * carries a result. The cancellation test relies on a second thread calling Cancel while DoIt is
 * still running.
 */
using System.Threading;

using NUnit.Framework;

using IxneLia.SharedCodeCS.Samples.Events;

namespace IxneLia.SharedCodeCS.Samples.Events.Tests
{
	/// <summary>
	/// Summary description for EventProducerTest.
	/// </summary>
	[TestFixture]
	public class EventProducerTest
	{
		private EventProducer ep = null;
		private bool receivedStartedEvent;
		private bool receivedCancelledEvent;
		private bool receivedFailedEvent;
		private bool receivedCompletedEvent;
		protected void Started(object sender, EventProducerEventArgs e)
		{
			receivedStartedEvent = true;
			this.eventProducerEventArg = e;
		}
		protected void Cancelled(object sender, EventProducerEventArgs e)
		{
			receivedCancelledEvent = true;
			this.eventProducerEventArg = e;
		}
		protected void Failed(object sender, EventProducerEventArgs e)
		{
			receivedFailedEvent = true;
			this.eventProducerEventArg = e;
		}
		protected void Completed(object sender, EventProducerEventArgs e)
		{
			receivedCompletedEvent = true;
			this.eventProducerEventArg = e;
		}

		/// <summary>
		/// Holds the argument of whichever event fired last, so the result assertions look at the
		/// final event raised, not the Started one.
		/// </summary>
		private EventProducerEventArgs eventProducerEventArg = null;

		[Test]
		public void DoIt_Success()
		{
			ep.DoIt(false);
			Assert.IsTrue(receivedStartedEvent);
			Assert.IsFalse(receivedFailedEvent);
			Assert.IsFalse(receivedCancelledEvent);
			Assert.IsTrue(receivedCompletedEvent);
			Assert.IsNotNull(this.eventProducerEventArg.resultValue);
		}

		[Test]
		public void DoIt_Cancelled()
		{
			// Start the thread that will cancel the do it request
			Thread t = new Thread(new ThreadStart(this.delayedCancelRequest));
			t.Start();

			ep.DoIt(false);
			Assert.IsTrue(receivedStartedEvent);
			Assert.IsFalse(receivedFailedEvent);
			Assert.IsTrue(receivedCancelledEvent);
			Assert.IsFalse(receivedCompletedEvent);
			// A cancelled run is expected to end with no result value on the last event's
			// argument.
			Assert.IsNull(this.eventProducerEventArg.resultValue);
		}
		private void delayedCancelRequest()
		{
			Thread.CurrentThread.Name = "Delayed canceller";
			// give time to finish the long task.
			Thread.Sleep(250);
			ep.Cancel();
		}
		
		[Test]
		public void DoIt_Failed()
		{
			// Passing true makes the run fail, as the asserts show: Started and then Failed fire,
			// and no result is set.
			ep.DoIt(true);
			Assert.IsTrue(receivedStartedEvent);
			Assert.IsTrue(receivedFailedEvent);
			Assert.IsFalse(receivedCancelledEvent);
			Assert.IsFalse(receivedCompletedEvent);
			Assert.IsNull(this.eventProducerEventArg.resultValue);
		}

		/// <summary>
		/// NUnit runs this before every test, so each test starts with a new producer, all four
		/// flags false and fresh subscriptions.
		/// </summary>
		[SetUp]
		public void SetUp()
		{
			this.ep = new EventProducer();
			this.receivedStartedEvent = false;
			this.receivedCancelledEvent = false;
			this.receivedFailedEvent = false;
			this.receivedCompletedEvent = false;

			this.ep.Started += new EventProducer.StartedEventHandler(this.Started);
			this.ep.Cancelled += new EventProducer.CancelledEventHandler(this.Cancelled);
			this.ep.Failed += new EventProducer.FailedEventHandler(this.Failed);
			this.ep.Completed += new EventProducer.CompletedEventHandler(this.Completed);
		}

		[TearDown]
		public void TearDown()
		{
		}
	}
}
