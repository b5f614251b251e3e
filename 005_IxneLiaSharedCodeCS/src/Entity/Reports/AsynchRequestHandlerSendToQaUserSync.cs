/*
 * Reserves each queued report for QaUserId, refreshing its ReportEx from the server first, and
 * logs each outcome under a "Send to QA User" message. A failure is logged and rethrown, ending
 * the loop. The finally block refreshes the QA report list whether or not the loop completed.
 */
using System;
using System.Collections;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Common;

using IxneLia.SharedCodeCS.Util;


namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class AsynchRequestHandlerSendToQaUserSync : GrindingARH
	{
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int QaUserId;
		public override void GrindingDoCall()
		{
			try
			{
				foreach (SuperReport superReport in superReportsToSubmit)
				{
					try
					{
						superReport.ReportEx = TransWrapper.getReportInformationEx(superReport.ReportEx);

						TransWrapper.reserveForQA(superReport.ReportEx, QaUserId);
						
						Log.logEvent("Send to QA User");
					}
					catch (Exception e)
					{
						Log.logEvent("Send to QA User failed");
						throw e;
					}
				}
			}
			finally
			{
				KeyedList keyedList = new KeyedList();
				keyedList = TransWrapper.getQAReports();
				Managers.ReportManager.GrindPartial(keyedList);
			}
		}
	}
}
