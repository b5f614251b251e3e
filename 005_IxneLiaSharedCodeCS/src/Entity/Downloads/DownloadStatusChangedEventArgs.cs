/*
 * Carries the step text that AsynchRequestHandlerDownload raises through StatusChanged.
 */
using System;

namespace IxneLia.SharedCodeCS.Entity.Downloads
{
	public class DownloadStatusChangedEventArgs : EventArgs
	{
		public string Status;
		public DownloadStatusChangedEventArgs()
		{
		}
		public DownloadStatusChangedEventArgs(string status)
		{
			Status = status;
		}
	}
}
