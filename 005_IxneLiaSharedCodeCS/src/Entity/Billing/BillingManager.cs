/*
 * Creates asynchronous request handlers that fetch or update transcriptionist and QA reviewer pay
 * rates. Each handler is wired to this manager's TransWrapper, so its DoCall issues the web
 * service request; the caller runs the handler and reads its Result. The update factories pass the
 * caller's ArrayList to the handler, which sends one update per element. Three public events, with
 * public On methods to raise them, let callers announce when an action starts, is cancelled or
 * completes; nothing in this class raises them itself. Initialize also prepares a detailed log
 * file whose size cap comes from configuration.
 */
using System;
using System.IO;
using System.Collections;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Billing;
using IxneLia.SharedCodeCS.Entity.InterceptThreshold;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Billing
{
	public class BillingManager : Manager
	{
		private Boolean	loggingEnabled = false;
		private LogFile detailedlog = null;

		public delegate void ActionStartedEventHandler(object sender, EventArgs e);
		public event ActionStartedEventHandler ActionStarted;

		public delegate void ActionCancelledEventHandler(object sender, EventArgs e);
		public event ActionCancelledEventHandler ActionCancelled;

		public delegate void ActionCompletedEventHandler(object sender, EventArgs e);
		public event ActionCompletedEventHandler ActionCompleted;			
		
		/// <summary>
		/// The null check makes raising a no-op when nobody has subscribed; the two methods below
		/// follow the same pattern.
		/// </summary>
		public void OnActionStarted(EventArgs e)
		{
			if (ActionStarted != null) ActionStarted(this, e );
		}

		public void OnActionCancelled(EventArgs e)
		{
			if (ActionCancelled != null) ActionCancelled(this, e );
		}

		public void OnActionCompleted(EventArgs e)
		{
			if (ActionCompleted != null) ActionCompleted(this, e );
		}		
		
		public bool LoggingEnabled
		{
			get { return loggingEnabled; }
			set { loggingEnabled = value; }
		}

		internal LogFile DetailedLog
		{
			get { return detailedlog; } 
		}

		/// <summary>
		/// The handler is returned without being run. TransWrapper is copied at creation, so a
		/// later change to the manager's TransWrapper does not reach handlers that already exist.
		/// </summary>
		public AsynchRequestHandlerMTPayRates GetMTPayRates()
		{
			AsynchRequestHandlerMTPayRates arh = new AsynchRequestHandlerMTPayRates();
			arh.TransWrapper = TransWrapper;
			return arh;
		}


		public AsynchRequestHandlerMTPayRatesEx GetMTPayRatesEx()
		{
			AsynchRequestHandlerMTPayRatesEx arh = new AsynchRequestHandlerMTPayRatesEx();
			arh.TransWrapper = TransWrapper;
			return arh;
		}


		/// <summary>
		/// The list is stored by reference, not copied, so it is read only when DoCall runs and
		/// each element is then cast to Transcriptionist.
		/// </summary>
		public AsynchRequestHandlerUpdateMTPayRates UpdateMTPayRates(System.Collections.ArrayList selectedTranscriptionist)
		{
			AsynchRequestHandlerUpdateMTPayRates arh = new AsynchRequestHandlerUpdateMTPayRates();
			arh.selectedTranscriptionist = selectedTranscriptionist;
			arh.TransWrapper = TransWrapper;
			return arh;
		}


		public AsynchRequestHandlerQAReviewerPayRates GetQAReviewerPayRates()
		{
			AsynchRequestHandlerQAReviewerPayRates arh = new AsynchRequestHandlerQAReviewerPayRates();
			arh.TransWrapper = TransWrapper;
			return arh;
		}


		public AsynchRequestHandlerUpdateQAPayRates UpdateQAPayRates(System.Collections.ArrayList selectedQAUser)
		{
			AsynchRequestHandlerUpdateQAPayRates arh = new AsynchRequestHandlerUpdateQAPayRates();
			arh.selectedQAUser = selectedQAUser;
			arh.TransWrapper = TransWrapper;
			return arh;
		}


        public AsynchRequestHandlerGetManagedTranscriptionistsEx GetManagedTranscriptionistsEx()
		{
			AsynchRequestHandlerGetManagedTranscriptionistsEx arh = new AsynchRequestHandlerGetManagedTranscriptionistsEx();
			arh.TransWrapper = TransWrapper;
			return arh;
		}


		
		public override void Initialize()
		{
			Log.logEvent("Initializing BillingManager");
			// Base initialization runs first, then the log file and its settings are set up.
			base.Initialize();

			detailedlog = new LogFile(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\TouchType\Logs\ReportManager.txt"));
			// Logging stays off unless the Logging section of the configuration enables
			// ReportManagerEnabled.
			LoggingEnabled = Config.getBooleanSetting("Logging", "ReportManagerEnabled", false);

			if(loggingEnabled)
			{
				// The size cap, 10000 KB when the setting is absent, is applied only when logging
				// is on.
				DetailedLog.MaxSize = Config.getIntegerSetting("Logging", "ReportManagerMaxSizeKB", 10000);
			}
			
		}
	}
}
