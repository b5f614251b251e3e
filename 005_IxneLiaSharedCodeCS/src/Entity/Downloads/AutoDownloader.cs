/*
 * Runs a looping thread that wakes every 5 seconds and raises DownloadStart once DownloadInterval
 * has passed since lastDownload, unless it counts as hibernating. Idle time builds up while
 * TransWrapper.LastActivity stays within 5 seconds of lastDownload, and drops back to zero on any
 * other activity. Once idle time passes HibernationInterval, no further downloads fire until
 * activity resets it. Start and Stop do nothing when the DisableAutoDownloader option is Yes.
 * SetNextDownload moves the next firing by backdating lastDownload.
 */
using System;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.PreferredTypistGroups;

namespace IxneLia.SharedCodeCS.Entity.Downloads
{
	//--------------------------------------------------------------------------
	// Class AutoDownloader
	//
	// Manages automatic downloading of new dictated voices.
	//
	//--------------------------------------------------------------------------
	#region class : AutoDownloader
	public class AutoDownloader : LoopingThread
	{
		/// <summary>
		/// Delegate for the <see cref="DownloadStart"/> event.
		/// </summary>
		public delegate void DownloadStartEventHandler(object sender, System.EventArgs e);

		// Private Variables
		private bool disableAutoDownload = true;

		/// <summary>
		/// Starts at construction time, so the first DownloadStart comes no sooner than one
		/// DownloadInterval later (10 minutes by default).
		/// </summary>
		internal DateTime lastDownload = DateTime.Now;
		/// <summary>
		/// Minutes of idle time, summed from the elapsed time between loop runs.
		/// </summary>
		private float idleMinutes = 0;
		private TimeSpan hibernationInterval = new TimeSpan(0,30,0);
		private TimeSpan downloadInterval = new TimeSpan(0,10,0);


		//-----------------------------------------------------
		// METHOD : AutoDownloader() - Constructor
		//-----------------------------------------------------
		public AutoDownloader() : base()
		{
			Name = "AutoDownloader";

			SleepMilliseconds = 5000;

			// The option defaults to No, so auto downloading stays on unless it is configured off.
			DisableAutoDownload = Config.YesNoOptionToBoolean(
				(Config.YesNoOption)Config.getEnumSetting(
				"Options",
				"DisableAutoDownloader",
				typeof(Config.YesNoOption),
				Config.YesNoOption.No));
		}

		/// <summary>
		/// Set whether or not to disable the automatic downloading.
		/// </summary>
		public bool DisableAutoDownload
		{
			get { return disableAutoDownload; }
			set { disableAutoDownload = value; }
		}

		/// <summary>
		/// Event that is raised when downloading of voices is about to start.
		/// </summary>
		public event DownloadStartEventHandler DownloadStart;


		//---------------------------------------------------------------
		// METHOD: OnDownloadStart()
		//---------------------------------------------------------------
		protected virtual void OnDownloadStart(System.EventArgs e)
		{
			if (DownloadStart != null)
				DownloadStart(this, e);
		}
		
		public DateTime LastDownload
		{
			get { return lastDownload; }
		}

		public float IdleMinutes
		{
			get { return idleMinutes; }
		}

		public TimeSpan HibernationInterval
		{
			get { return hibernationInterval; }
			set { hibernationInterval = value; }
		}

		public TimeSpan DownloadInterval
		{
			get { return downloadInterval; }
			set { downloadInterval = value; }
		}

		//-----------------------------------------------------
		// PROPERTY : IsHibernating()
		//-----------------------------------------------------
		public bool IsHibernating
		{
			get
			{
				// Strictly greater: with the 30-minute default, exactly 30.0 idle minutes is not
				// yet hibernating.
				return IdleMinutes > HibernationInterval.TotalMinutes;
			}
		}

		//-----------------------------------------------------
		// METHOD : SetNextDownload()
		//-----------------------------------------------------
		public void SetNextDownload(TimeSpan ts)
		{
			// Example: ts 10 seconds and interval 10 minutes give lastDownload = now + 10s −
			// 10min, so 10 seconds later DoLoop sees a full interval has passed and fires.
			lastDownload = DateTime.Now.Add(ts).Subtract(DownloadInterval);
		}
		//-----------------------------------------------------
		// METHOD : Start()
		//-----------------------------------------------------
		public override void Start()
		{
			// When disabled, the thread is never started.
			if (!DisableAutoDownload)
			{
				base.Start();
			}
		}

		//-----------------------------------------------------
		// METHOD : Stop()
		//-----------------------------------------------------
		public override void Stop()
		{
			if (!DisableAutoDownload)
			{
				Stop(true);
			}
		}

		//-----------------------------------------------------
		// METHOD : DoLoop()
		//-----------------------------------------------------
		DateTime lastLoopRun = DateTime.Now;
		public override bool DoLoop() 
		{
			// Usually about 5 seconds, the sleep time plus the loop's own work; this is what gets
			// added to idle time.
			TimeSpan timeSinceLastLoopRun = DateTime.Now.Subtract(lastLoopRun);
			lastLoopRun = DateTime.Now;

			// Only activity stamped within 5 seconds of the last auto download counts as idle;
			// anything else zeroes the idle time.
			if (AreClose(TransWrapper.LastActivity, LastDownload, new TimeSpan(0,0,0,5)))
			{
				idleMinutes += (float)timeSinceLastLoopRun.TotalMinutes;
			}
			else
			{
				idleMinutes = 0;
			}

			string mylog = "Idle";
			if (idleMinutes > 0)
				mylog+=" for "+(int)(idleMinutes*60)+" seconds";

			if (IsHibernating)
			{
				mylog += " - Hibernating";
			}

			Log.logEvent(mylog);

			// Hibernation is checked only after the interval, and neither path updates
			// lastDownload.
			if (DateTime.Now.Subtract(LastDownload) < DownloadInterval)
				return true;

			if (IsHibernating)
				return true;

			Log.logEvent("!!! Firing DownloadStart Event !!!");
			// Stamped before the event is raised, so the next interval counts from this firing and
			// not from when handlers finish.
			lastDownload = DateTime.Now;
			OnDownloadStart(System.EventArgs.Empty);

			return true;
		}

		/// <summary>
		/// Compares the absolute difference, inclusive of the limit; dates exactly 5 seconds apart
		/// count as close.
		/// </summary>
		public bool AreClose(DateTime date1, DateTime date2, TimeSpan maxTimespan)
		{
			TimeSpan ts;
			if (date1 > date2)
				ts = date1.Subtract(date2);
			else
				ts = date2.Subtract(date1);

			return (maxTimespan >= ts);
		}
	}
	#endregion
}
