/*
 * Runs one download pass on the calling thread and publishes what it fetched as a new
 * DownloadBatch in Result. It first claims the DownloadManager's executingDownload slot, then
 * fetches user relationships and works out which voice worktypes were granted or revoked compared
 * with CurrentWorktypes. After that it pulls voices, report counts and lists, preferred rules and
 * announcements. StatusChanged is raised before each fetch with text naming the step. A first
 * download, marked by ModifiedLastModified left at DateTime.MinValue, fetches every voice, while
 * later ones ask only for changes since the stored timestamps. Cancellation is checked twice
 * between phases, and the slot is freed in finally however the pass ends.
 */
using System;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Voices;

namespace IxneLia.SharedCodeCS.Entity.Downloads
{
	#region class AsynchRequestHandlerDownload

	public class AsynchRequestHandlerDownload : AsynchRequestHandler
	{
		public delegate void StatusChangedEventHandler(object sender, DownloadStatusChangedEventArgs e);

		/// <summary>
		/// When true, the server is asked to refresh relationships before they are fetched.
		/// </summary>
		public bool RefreshUserRelationships;
		public DateTime RevokedLastModified;
		/// <summary>
		/// DateTime.MinValue marks the first download, which fetches all voices instead of changes
		/// since this time.
		/// </summary>
		public DateTime ModifiedLastModified;
		/// <summary>
		/// Compared by id with the downloaded worktypes; must not be null, because
		/// DownloadBatch.Subtract throws on null.
		/// </summary>
		public VoiceWorktype[] CurrentWorktypes;
		public DownloadManager DownloadManager;

		/// <summary>
		/// Assigned only as the last step, so a cancelled or failed pass never sets it.
		/// </summary>
		public DownloadBatch Result;

		public event StatusChangedEventHandler StatusChanged;
		protected virtual void OnStatusChanged(DownloadStatusChangedEventArgs e)
		{
			if (StatusChanged != null) StatusChanged(this, e);
		}

		public override void DoCall()
		{
			// The throw comes before the try, so the finally below does not clear the slot held by
			// the running download.
			if (DownloadManager.executingDownload != null)
			{
				throw new Exception("Cannot perform download, another download is already running");
			}

			try
			{
				// While set, DownloadManager.IsDownloadExecuting and ExecutingDownload report this
				// pass, which lets GrindingARH find it and cancel it.
				DownloadManager.executingDownload = this;

				Log.logEvent("Download started");
				DownloadBatch db = new DownloadBatch();

				OnStatusChanged(new DownloadStatusChangedEventArgs("Refreshing user relationships"));
				if (RefreshUserRelationships)
					TransWrapper.RefreshUserRelationships();

				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading user relationships"));
				db.userRelationships = TransWrapper.GetUserRelationships();

				// Merges the worktypes of the three roles, keeping one entry per id.
				VoiceWorktype[] newWorktypes = db.Add(
					db.UserRelationships.transcriptionistUR.voiceWorktypes,
					db.UserRelationships.transcriptionManagerUR.voiceWorktypes,
					db.UserRelationships.QAReviewerUR.voiceWorktypes);
				// Example: current {A,B} and new {B,C} give granted {C} and revoked {A}.
				db.CalculateGrantedAndRevokedVoiceWorktypes(this.CurrentWorktypes, newWorktypes);

				bool initialDownload = ModifiedLastModified == DateTime.MinValue;

				// Cancel takes effect only at these checks; the exception skips the rest and
				// leaves Result unset.
				if (IsCancelled)
					throw new RequestCancelledException();


				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading Pool voices count"));
				db.VoiceCount = TransWrapper.GetVoicesCount(null);
				Log.logEvent("Downloaded Pool voice count" + db.VoiceCount + " voices");


				// The full voice list stands in for both delta lists, so those are left empty.
				if (initialDownload)
				{
					OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading voices"));
					db.newWorktypesVoices = new KeyedList();
					db.revokedVoices = new KeyedList();
					db.modifiedVoices = TransWrapper.GetVoices(null);
				}
				else
				{
					// The server is queried only for newly granted worktypes; otherwise an empty
					// list keeps NewWorktypesVoices non-null.
					if (db.GrantedVoiceWorktypes.Length != 0)
					{
						OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading voices for new worktypes"));
						db.newWorktypesVoices = TransWrapper.GetVoicesForVoiceWorktypes(db.GrantedVoiceWorktypes);
						Log.logEvent("Downloaded " + db.NewWorktypesVoices.Count + " new worktypes voices");
					}
					else
					{
						db.newWorktypesVoices = new KeyedList();
					}

					// With no stored revoked timestamp, revoked voices are fetched from the same
					// point as modified ones; the field itself is overwritten.
					if (RevokedLastModified == DateTime.MinValue)
						RevokedLastModified = ModifiedLastModified;
					OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading revoked voices"));
					db.revokedVoices = TransWrapper.GetRevokedVoices(DateUtil.MakeOracleDateString(RevokedLastModified));
					Log.logEvent("Downloaded " + db.revokedVoices.Count + " revoked voices");

					OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading voices"));
					db.modifiedVoices = TransWrapper.GetVoices(DateUtil.MakeOracleDateString(ModifiedLastModified));
					Log.logEvent("Downloaded " + db.ModifiedVoices.Count + " modified voices");
				}

				if (IsCancelled)
					throw new RequestCancelledException();


				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading rejected reports count"));
				db.RejectedReportCount = TransWrapper.getRejectedReportsCount();
				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading rejected reports"));
				db.rejectedReports = TransWrapper.getRejectedReports();




				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading QA reports Count"));
				db.QAReportCount = TransWrapper.getQAReportsCount();
				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading QA reports"));
				db.qAReports = TransWrapper.getQAReports();

				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading QA Management reports Count"));
				db.QaManagementReportCount = TransWrapper.getQAManagementReportsCount();
				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading QA Management reports"));
				db.qAManagementReports = TransWrapper.getQAManagementReports();



				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading preferred rules"));
				db.preferredRules = TransWrapper.GetUserPreferredRules();


				OnStatusChanged(new DownloadStatusChangedEventArgs("Downloading announcements"));
				db.announcements = TransWrapper.getAnnouncements();

				Log.logEvent("Download Complete");
				this.Result = db;
			}
			finally
			{
				// Frees the slot on success, cancellation or error, so the next download and any
				// waiting GrindingARH can proceed.
				DownloadManager.executingDownload = null;
			}
		}
	}
	#endregion

}
