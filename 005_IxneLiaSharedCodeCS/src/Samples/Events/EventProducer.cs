using System;
using System.Timers;
using System.Threading;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Samples.Events
{
	/// <summary>
	/// Sample showing how events report start, completion, cancellation and failure of a long
	/// operation.
	/// </summary>
	public class EventProducer
	{
		// Need to define an "EventHandler" for each event the object needs to raise
		//
		public event StartedEventHandler		Started;
		public event CompletedEventHandler		Completed;
		public event CancelledEventHandler		Cancelled;
		public event FailedEventHandler			Failed;
		public delegate void StartedEventHandler(object sender, EventProducerEventArgs e);
		public delegate void CompletedEventHandler(object sender, EventProducerEventArgs e);
		public delegate void CancelledEventHandler(object sender, EventProducerEventArgs e);
		public delegate void FailedEventHandler(object sender, EventProducerEventArgs e);

		// For each of the above, need to create an event raising method
		//
		protected virtual void OnStarted(EventProducerEventArgs e)
		{
			// Testing for null avoids a NullReferenceException when no handler is subscribed. The
			// field is read twice, so a handler removed between the test and the call on another
			// thread could still fault.
			if (Started != null)    Started(this, e);
		}
		protected virtual void OnCompleted(EventProducerEventArgs e)
		{
			if (Completed != null)  Completed(this, e);
		}
		protected virtual void OnCancelled(EventProducerEventArgs e)
		{
			if (Cancelled != null)  Cancelled(this, e);
		}
		protected virtual void OnFailed(EventProducerEventArgs e)
		{
			if (Failed != null)     Failed(this, e);
		}

		// Used to cancel current operation
		bool cancelled = false;

		// A method used to "do" something.. The real work if "think threaded operation".  Sleep would be your database lookup.
		public void DoIt(bool raiseException)
		{
			// Cleared at each start so an earlier Cancel does not stop a new run.
			cancelled = false;
			try
			{
				OnStarted(new EventProducerEventArgs());
				if (raiseException)
				{
					throw new Exception("DoIt failed");
				}
				int count = 0;
				// Up to ten 100 ms sleeps, about one second in total; Cancel from another thread
				// is noticed within one sleep.
				while (!cancelled && count++ < 10)
				{
					Thread.Sleep(100);
				}

				if (cancelled)
				{
					OnCancelled(new EventProducerEventArgs());
				}
				else
				{
                    OnCompleted(new EventProducerEventArgs(new EventProducerResult()));
				}
			}
			catch (Exception e2)
			{
				// The raiseException path also ends here, so Failed fires after Started and no
				// other event follows.
				OnFailed(new EventProducerEventArgs(e2));
			}
		}

		// A method to cancel the DoIt method.
		public void Cancel()
		{
			cancelled = true;
		}
	}

	/// <summary>
	/// Exactly one of resultValue and e is set, by completion or failure; both are null for Started
	/// and Cancelled.
	/// </summary>
	public class EventProducerEventArgs : EventArgs
	{
		public EventProducerResult	resultValue		= null;
		public Exception			e				= null;

		public EventProducerEventArgs() {}
		public EventProducerEventArgs(Exception e)
		{
			this.e = e;
		}

		public EventProducerEventArgs(EventProducerResult resultValue)
		{
			this.resultValue = resultValue;
		}
	}

	public class EventProducerResult
	{
		public EventProducerResult()
		{}
	}
}
