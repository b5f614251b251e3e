/*
 * Marks each queued report complete on the server after refreshing its ReportEx, and records the
 * transId of each report that succeeds. The loop stops at the first failure, which is logged and
 * rethrown. The finally block refreshes the QA report list through GrindPartial in every case.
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
	public class AsynchRequestHandlerMarkAsCompleteSync : GrindingARH
	{
		public ArrayList superReportsToSubmit;
		public ArrayList superReportTransIds = new ArrayList();
		public int Result;
		public ReportManager ReportManager;
		public override void GrindingDoCall()
		{
			try
			{
				foreach (SuperReport superReport in superReportsToSubmit)
				{
					try
					{
						superReport.ReportEx = TransWrapper.getReportInformationEx(superReport.ReportEx);
						TransWrapper.sendReportComplete(superReport.ReportEx);
						// Added only after sendReportComplete returns, so the list holds just the
						// reports that were actually marked; a failed report adds nothing.
						superReportTransIds.Add (superReport.ReportEx.transId);
						Log.logEvent("Mark as complete");
					}
					catch (Exception e)
					{
						Log.logEvent("Mark as complete failed");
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
