/*
 * Returns each queued report to the QA pool, replacing its ReportEx with fresh server information
 * before the ReturnToQAPool call. The first failure is logged and rethrown, which ends the loop,
 * and reports handled before it stay returned. The finally block refreshes the QA report list
 * either way.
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
	public class AsynchRequestHandlerReturnToQAPoolSync : GrindingARH
	{
		public ArrayList superReportsToSubmit;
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
						TransWrapper.ReturnToQAPool(superReport.ReportEx);						
						Log.logEvent("Mark as complete");
					}
					catch (Exception e)
					{
						Log.logEvent("Return To QA Pool failed");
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
