using System;
using System.Threading;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.WebService
{
	/// <summary>
	/// Base of every request to the transcription server. DoCall holds the request; it can be
	/// called directly (blocking), or run on a worker thread by Begin, which reports the outcome
	/// through the events: Started, then Completed (also for a cancelled request) or Failed.
	/// </summary>
	public abstract class AsynchRequestHandler
	{
		public enum Statuses
		{
			Pending,
			Executing,
			Cancelling,
			Cancelled,
			Completed,
			Failed
		}

		public event StartedEventHandler	Started;
		public event CompletedEventHandler	Completed;
		public event FailedEventHandler		Failed;
		public delegate void StartedEventHandler(object sender, EventArgs e);
		public delegate void CompletedEventHandler(object sender, EventArgs e);
		public delegate void FailedEventHandler(object sender, EventArgs e);

		/// <summary>
		/// The wrapper DoCall talks through; Cancel aborts its call in flight.
		/// </summary>
		public TransWrapper transWrapper;

		private Statuses status = Statuses.Pending;
		private System.Exception exception = null;
		private Thread worker = null;

		public TransWrapper TransWrapper
		{
			get { return transWrapper; }
			set { transWrapper = value; }
		}

		public Statuses Status
		{
			get { return status; }
		}

		/// <summary>
		/// What DoCall threw when the request Failed; null otherwise.
		/// </summary>
		public System.Exception Exception
		{
			get { return exception; }
		}

		public bool IsCancelled
		{
			get { return status == Statuses.Cancelling || status == Statuses.Cancelled; }
		}

		public abstract void DoCall();

		public string GetMyName()
		{
			return GetType().Name;
		}

		/// <summary>
		/// Starts DoCall on a worker thread and returns at once.
		/// </summary>
		public void Begin()
		{
			status = Statuses.Executing;
			worker = new Thread(new ThreadStart(Run));
			worker.Name = GetMyName();
			worker.IsBackground = true;
			worker.Start();
		}

		/// <summary>
		/// Blocks until a request started by Begin has ended and its events are raised.
		/// </summary>
		public void WaitForRequestToComplete()
		{
			if (worker != null)
				worker.Join();
		}

		/// <summary>
		/// Marks a running request Cancelling, which DoCall may check between remote calls, and
		/// cancels the remote call in flight, which then throws RequestCancelledException.
		/// </summary>
		public void Cancel()
		{
			if (status != Statuses.Pending && status != Statuses.Executing)
				return;
			status = Statuses.Cancelling;
			if (transWrapper != null)
				transWrapper.cancelRequest();
		}

		private void Run()
		{
			OnStarted(EventArgs.Empty);
			try
			{
				DoCall();
			}
			catch (RequestCancelledException)
			{
				status = Statuses.Cancelling;
			}
			catch (System.Exception e)
			{
				Log.logEvent(GetMyName() + " failed: " + e.Message);
				exception = e;
				status = Statuses.Failed;
				OnFailed(EventArgs.Empty);
				return;
			}
			status = (status == Statuses.Cancelling) ? Statuses.Cancelled : Statuses.Completed;
			OnCompleted(EventArgs.Empty);
		}

		protected virtual void OnStarted(EventArgs e)
		{
			if (Started != null)	Started(this, e);
		}
		protected virtual void OnCompleted(EventArgs e)
		{
			if (Completed != null)	Completed(this, e);
		}
		protected virtual void OnFailed(EventArgs e)
		{
			if (Failed != null)		Failed(this, e);
		}
	}
}
