/*
 * Runs a background loop that asks the update cluster, at a fixed interval, whether a newer
 * version of the running application exists, and reports each answer through events. Start moves
 * the state from Stopped to Running and Stop moves it from Running to Stopping. The state goes
 * back to Stopped only when the worker loop ends, so Start is ignored until the previous loop has
 * finished. The check and the UpdateAvailable and UpdateNotAvailable events run on the worker
 * thread, so handlers that touch forms must marshal to the UI thread themselves.
 */
using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;
using IxneLia.SharedCode2.AutoCloseMsgBox;

namespace IxneLia.SharedCodeCS.UpdateAgentLib
{
	public class UpdateAgent
	{
		#region "Enumerations"
		public enum UpdateAgentState
		{
			Running,
			Stopping,
			Stopped,
      }
		#endregion

		#region "Members"
		/// <summary>
		/// Read by the worker loop on every pass; written by Start, Stop and the worker's finally
		/// block.
		/// </summary>
		private UpdateAgentState state;
		private string jezebelClusterURL ;
		private string appTitle;
		private string currentAppVersion;
		private bool supressAutoUpdateForm;
		private int sleepMinutes;
		private Thread checkUpdatesT;
		#endregion

		#region "Event Handlers"
		public delegate void UpdateAgentStartedEventHandler(object sender, EventArgs e);
		public event UpdateAgentStartedEventHandler UpdateAgentStarted;
		protected virtual void OnUpdateAgentStarted(EventArgs e)
		{
			if (UpdateAgentStarted != null)
				UpdateAgentStarted(this, e);
		}

		public delegate void UpdateAgentStoppedEventHandler(object sender, EventArgs e);
		public event UpdateAgentStoppedEventHandler UpdateAgentStopped;
		protected virtual void OnUpdateAgentStopped(EventArgs e)
		{
			if (UpdateAgentStopped != null)
				UpdateAgentStopped(this, e);
		}

		public delegate void UpdateAvailableEventHandler(object sender, CancelEventArgs e);
		public event UpdateAvailableEventHandler UpdateAvailable;
		protected virtual void OnUpdateAvailable(CancelEventArgs e)
		{
			if (UpdateAvailable != null)
				UpdateAvailable(this, e);
		}

		public delegate void UpdateNotAvailableEventHandler(object sender, CancelEventArgs e);
		public event UpdateNotAvailableEventHandler UpdateNotAvailable;
		protected virtual void OnUpdateNotAvailable(CancelEventArgs e)
		{
			if (UpdateNotAvailable != null)
				UpdateNotAvailable(this, e);
		}
		#endregion

		#region "Constructors"
		public UpdateAgent(string appTitle, string currentAppVersion)
		{
			this.state = UpdateAgentState.Stopped;
			this.jezebelClusterURL = IxneLia.SharedCode2.Config.getSetting("Cluster", "JezebelClusterURL", "http://cluster.example/cluster/");
			this.currentAppVersion = currentAppVersion;
			this.appTitle = appTitle;
			// With 31, the first check happens a little over 31 minutes after Start rather than
			// immediately, and later checks follow at the same spacing.
			this.sleepMinutes = 31;

			supressAutoUpdateForm = false;
		}
		#endregion

		#region "Properties"
		public UpdateAgentState State
		{
			get
			{
				return state;
			}
			set
			{
				state = value;
			}
		}

		public string JezebelClusterURL
		{
			get
			{
				return jezebelClusterURL;
			}
			set
			{
				jezebelClusterURL = value;
			}
		}

        public string AppTitle
		{
			get
			{
				return appTitle;
			}
		}

		public string CurrentAppVersion
		{
			get
			{
				return currentAppVersion;
			}
			set
			{
				currentAppVersion = value;
			}
		}

		public bool SupressAutoUpdateForm
		{
			get
			{
				return supressAutoUpdateForm;
			}
			set
			{
				supressAutoUpdateForm = value;
			}
		}
		#endregion

		#region Methods
		public void Start()
		{
			if (state == UpdateAgentState.Stopped)
			{
				BeginCheckUpdates();
			}
		}

		public void Stop()
		{
			// Stop only sets a flag; the loop notices it at its next half-second poll, or after a
			// check already in progress returns, and then sets Stopped itself.
			if (state == UpdateAgentState.Running)
				state = UpdateAgentState.Stopping;
		}

		private void BeginCheckUpdates()
		{
			state = UpdateAgentState.Running;

			// Start check update thread
			checkUpdatesT = new Thread(new ThreadStart(CheckUpdates));
			checkUpdatesT.Name = "CheckUpdates";
			checkUpdatesT.IsBackground = true;
			checkUpdatesT.Start();
			
			System.EventArgs e = new EventArgs();
			// UpdateAgentStarted is raised on the caller's thread right after the worker starts,
			// so the worker may already be polling when handlers run.
			OnUpdateAgentStarted(e);
		}

		private void CheckUpdates()
		{
			try
			{
				TimeSpan tsSpan = new TimeSpan(0, sleepMinutes, 0);
				TimeSpan tsDiff;
				DateTime dtStart = DateTime.Now;

				IxneLia.SharedCode2.Log.logEvent("Update Agent Check started.");
				while(state == UpdateAgentState.Running)
				{
					// Polling every 500 ms bounds how long Stop takes to be noticed while no check
					// is running.
					Thread.Sleep(500);

					tsDiff = DateTime.Now.Subtract(dtStart);
					// CompareTo greater than zero means the elapsed time must strictly exceed the
					// interval.
					if (tsDiff.CompareTo(tsSpan) > 0)
					{
						// The clock restarts before the check, so the spacing is measured between
						// check starts rather than from the end of each check.
						dtStart = DateTime.Now;

						if (IsUpdateAvailable())
						{
							CancelEventArgs e = new CancelEventArgs(false);
							OnUpdateAvailable(e);

							// A handler that sets Cancel on UpdateAvailable stops the agent;
							// UpdateNotAvailable gets the same argument type, but the loop
							// continues whatever a handler sets there.
							if(e.Cancel) // Stop
							{
								Stop();
							}
						}
						else
						{
							// Fire update not available event
							CancelEventArgs e = new CancelEventArgs(false);
							OnUpdateNotAvailable(e);

						}
					}
				}
			}
			catch (ThreadAbortException taex)
			{
				Console.WriteLine(taex.ToString());
			}
			catch(Exception ex)
			{
				IxneLia.SharedCode2.Log.logEvent("Error while checking updates:: " + ex.ToString());
			}
			finally
			{
				// Runs however the loop ends, including after an exception, so the state returns
				// to Stopped and Start can be called again.
				state = UpdateAgentState.Stopped;
				IxneLia.SharedCode2.Log.logEvent("Update Agent's Check Update is now " + state.ToString() + ".");
			}
		}

		/// <summary>
		/// Any exception from the check is logged and reported as false, so a failed check reaches
		/// the loop as "no update" and raises UpdateNotAvailable.
		/// </summary>
		public bool IsUpdateAvailable()
		{
			try
			{
				Log.logEvent("UpdateAgentLig::UpdateAgent:: Checking for Updates...");
				if (IxneLia.SharedCode2.UpdateAgentUtil.isPatchAvailable(IxneLiaApplication.AppName, CurrentAppVersion, jezebelClusterURL))
				{
					return true;
				}
				else   
				{
					return false;
				}
			}
			catch (Exception ex)
			{
				Log.logEvent("Error while checking for updates. " + ex.ToString(), LogFile.LogLevel.ERROR);
				return false;
			}
		}
		#endregion
	}
}
