using System;
using System.Threading;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Voices;

namespace IxneLia.SharedCodeCS.Entity.Downloads
{

	#region class GrindingARH

	/// <summary>
	/// GrindingARH encapsulates the common functionality for requests that
	/// must not run alongside a download.  The current download is cancelled
	/// and the AutoDownloader is stopped before the request is performed;
	/// upon completion of the DoCall-method the AutoDownloader is restarted.
	/// </summary>
	public abstract class GrindingARH : AsynchRequestHandler
	{
		/// <summary>
		/// Shows whether this request cancelled a running download, which triggers a quick retry
		/// afterward.
		/// </summary>
		private bool cancelledDownload = false;

		public abstract void GrindingDoCall();

		public bool CancelledDownload
		{
			get { return cancelledDownload;}
		}

		public override void DoCall()
		{
			// Call Cancel on the current Download, if taking place
			if (Managers.DownloadManager.IsDownloadExecuting)
			{
				Managers.DownloadManager.ExecutingDownload.Cancel();
				// Cancel only sets a flag; the download stops at its next IsCancelled check, so it
				// is waited for below before GrindingDoCall starts.
				cancelledDownload = true;
			}

			try
			{
				// Stop the download timer
				if (Managers.DownloadManager.AutoDownloader.State != States.Stopped)
				{
					// Stop(true) is called directly because the overridden Stop() does nothing
					// when auto-download is disabled.
					Managers.DownloadManager.AutoDownloader.Stop(true);
				}

				// Wait until the cancelled download has actually stopped
				while (Managers.DownloadManager.IsDownloadExecuting)
				{
					Thread.Sleep(50);
				}

				// Perform the actual request
				GrindingDoCall();

				if (cancelledDownload == true)
				{
					// So that we don't waste time waiting for downloading to kick in
					Managers.DownloadManager.AutoDownloader.SetNextDownload(new TimeSpan(0,0,10));
				}
			}
			finally
			{
				// We must ensure that AutoDownloader is restarted, even if
				// there were errors during processing.
				if (Managers.DownloadManager.AutoDownloader.State != States.Running)
				{
					// Start() does nothing when auto-download is disabled, so a disabled
					// downloader stays stopped.
					Managers.DownloadManager.AutoDownloader.Start();
				}
			}
		}
	}
	#endregion

}
