/*
 * Manager that owns the single AutoDownloader and the slot for the download now running.
 * DownloadAsynch only builds and configures an AsynchRequestHandlerDownload; the slot is claimed
 * when that handler's DoCall runs. Start passes through to the AutoDownloader, and Destroy stops
 * it only while it is running. The AutoDownloader and ExecutingDownload getters throw when their
 * field is null, so callers test IsDownloadExecuting before using ExecutingDownload.
 */
using System;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Downloads
{
	#region class DownloadManager

	public class DownloadManager : Manager
	{
		#region Properties
		public AutoDownloader AutoDownloader
		{
			get
			{
				if (autoDownloader == null)
					throw new System.ApplicationException("autoDownloader object is currently null");
				return autoDownloader;
			}
		}

		public AsynchRequestHandlerDownload ExecutingDownload
		{
			get
			{
				if (executingDownload == null)
					throw new System.ApplicationException("executingDownload object is currently null");
				return executingDownload;
			}
		}

		public bool IsDownloadExecuting
		{
			get
			{
				return executingDownload != null;
			}
		}

		#endregion

		private AutoDownloader autoDownloader = new AutoDownloader();
		/// <summary>
		/// In the code here, written only by AsynchRequestHandlerDownload.DoCall, which sets it at
		/// the start and clears it in finally.
		/// </summary>
		internal AsynchRequestHandlerDownload executingDownload = null;

		public override void Initialize()
		{
			base.Initialize();
			Log.logEvent("Initializing DownloadManager");
		}

		public override void Start()
		{
			AutoDownloader.Start();
		}

		public override void Destroy()
		{
			if (AutoDownloader.State == States.Running)
			{
				AutoDownloader.Stop();
			}
		}

		//-------------------------------------------------------------
		// METHOD : DownloadAsynch()
		//
		//-------------------------------------------------------------
		public AsynchRequestHandlerDownload DownloadAsynch(bool refreshUserRelationships, VoiceWorktype[] currentWorktypes)
		{
			// Both timestamps at DateTime.MinValue make the pass an initial download that fetches
			// every voice.
			return DownloadAsynch(refreshUserRelationships, DateTime.MinValue, DateTime.MinValue, currentWorktypes);
		}

		//-------------------------------------------------------------
		// METHOD : DownloadAsynch()
		//
		//-------------------------------------------------------------
		public AsynchRequestHandlerDownload DownloadAsynch(bool refreshUserRelationships, DateTime revokedLastModified, DateTime modifiedLastModified, VoiceWorktype[] currentWorktypes)
		{
			AsynchRequestHandlerDownload arh = new AsynchRequestHandlerDownload();
			arh.RefreshUserRelationships = refreshUserRelationships;
			arh.ModifiedLastModified = modifiedLastModified;
			arh.RevokedLastModified = revokedLastModified;
			arh.CurrentWorktypes = currentWorktypes;
			arh.transWrapper = TransWrapper;
			arh.DownloadManager = this;
			return arh;
		}
	}
	#endregion

}
