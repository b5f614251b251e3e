using System;
using System.Collections;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.InterceptThreshold
{
	//---------------------------------------------------------------
	// InterceptManager/Manager class
	//---------------------------------------------------------------
	#region Class InterceptManager

	public class InterceptManager : Manager
	{
		/// <summary>
		/// Delegate for the <see cref="ActionStarted"/> event.
		/// </summary>
		public delegate void ActionStartedEventHandler(object sender, System.EventArgs e);
		/// <summary>
		/// Delegate for the <see cref="ActionCancelled"/> event.
		/// </summary>
		public delegate void ActionCancelledEventHandler(object sender, System.EventArgs e);
		/// <summary>
		/// Delegate for the <see cref="ActionCompleted"/> event.
		/// </summary>
		public delegate void ActionCompletedEventHandler(object sender, System.EventArgs e);

		private bool loggingEnabled = false;
		private LogFile detailedlog = null;

		/// <summary>
		/// Initialize must be called before use, since the detailed log is created there.
		/// </summary>
		public InterceptManager() : base()
		{
		}

		/// <summary>
		/// Event that is raised when the InterceptManager has started the execution of a new action.
		/// </summary>
		public event ActionStartedEventHandler ActionStarted;

		/// <summary>
		/// Event that is raised when the current action being performed by the InterceptManager
		/// has been cancelled.
		/// </summary>
		public event ActionCancelledEventHandler ActionCancelled;
		/// <summary>
		/// Event that is raised when the current action being performed by the InterceptManager
		/// has been completed.
		/// </summary>
		public event ActionCompletedEventHandler ActionCompleted;

		/// <summary>
		/// Used to raise the <see cref="ActionStarted"/> event.
		/// </summary>
		/// <param name="e"></param>
		public void OnActionStarted(System.EventArgs e)
		{
			// The null check skips raising when no handler is attached; the same applies to the
			// two raisers below.
			if ( ActionStarted != null )
				ActionStarted(this,e);
		}
		/// <summary>
		/// Used to raise the <see cref="ActionCancelled"/> event.
		/// </summary>
		/// <param name="e"></param>
		public void OnActionCancelled(System.EventArgs e)
		{
			if ( ActionCancelled != null )
				ActionCancelled(this,e);
		}
		/// <summary>
		/// Used to raise the <see cref="ActionCompleted"/> event.
		/// </summary>
		/// <param name="e"></param>
		public void OnActionCompleted(System.EventArgs e)
		{
			if ( ActionCompleted != null )
				ActionCompleted(this,e);
		}

		public bool LoggingEnabled
		{
			get { return loggingEnabled; }
			set { loggingEnabled = value; }
		}

		/// <summary>
		/// Null until Initialize has run.
		/// </summary>
		internal LogFile DetailedLog
		{
			get { return detailedlog; }
		}

		/// <summary>
		/// Returns an unstarted handler; the caller runs it, and with no filters set it fetches all
		/// thresholds.
		/// </summary>
		public AsyncRequestHandlerGetInterceptThresholds GetInterceptThresholds()
		{
			AsyncRequestHandlerGetInterceptThresholds arh = new AsyncRequestHandlerGetInterceptThresholds();
			arh.TransWrapper = TransWrapper;
			return arh;
		}

		/// <summary>
		/// Builds the same handler as GetInterceptThresholds; the Ex call is chosen in DoCall only
		/// when transcptionist or transAccount is set on the returned handler.
		/// </summary>
		public AsyncRequestHandlerGetInterceptThresholds GetInterceptThresholdsEx()
		{
			AsyncRequestHandlerGetInterceptThresholds arh = new AsyncRequestHandlerGetInterceptThresholds();
			arh.TransWrapper = TransWrapper;
			return arh;
		}
		public AsynchRequestHandlerGetManagedTranscriptionistsEx GetManagedTranscriptionistsEx()
		{
			AsynchRequestHandlerGetManagedTranscriptionistsEx arh = new AsynchRequestHandlerGetManagedTranscriptionistsEx();
			arh.TransWrapper = TransWrapper;
			return arh;
		}

		/// <summary>
		/// The list is stored, not sent; each element must be an Intercept, since DoCall casts
		/// every item.
		/// </summary>
		public AsyncRequestHandlerSetInterceptThresholds SetInterceptThresholds(ArrayList intercept)
		{
			AsyncRequestHandlerSetInterceptThresholds arh = new AsyncRequestHandlerSetInterceptThresholds();
			arh.Incpts = intercept;
			arh.TransWrapper = TransWrapper;
			return arh;
		}

		//----------------------------------------------------------------
		// METHOD : Initialize
		//
		//   This method must be called before working with this class.
		//
		//----------------------------------------------------------------
		public override void Initialize() 
		{
			Log.logEvent("Initializing InterceptManager");

			base.Initialize();
      

			// The log is created whether or not logging is enabled; only its size limit depends on
			// the setting.
			detailedlog = new LogFile( 
				System.IO.Path.Combine(
					Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
					@"IxneLia\TouchType3\Logs\ReportManager.txt"));

			// The logging switch defaults to off when the setting is absent.
			LoggingEnabled = Config.getBooleanSetting("Logging","ReportManagerEnabled",false);
			if ( loggingEnabled == true ) 
			{
				// The maximum size is read in KB and defaults to 10000 when not configured.
				DetailedLog.MaxSize = Config.getIntegerSetting("Logging","ReportManagerMaxSizeKB",10000);
			}
		}
	}
	#endregion
}
