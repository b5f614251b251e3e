/*
 * Selects each report in superReportsToSelect for QA on behalf of Managers.UserId and collects the
 * transIds of those selected. Unlike the sibling handlers it has no finally block, so the QA
 * report list is refreshed only when every selection succeeds.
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
	public class AsynchRequestHandlerSelectForQaSync : GrindingARH
	{
		public ArrayList superReportsToSelect;
		public ArrayList superReportTransIds = new ArrayList();
		public int Result;
		public ReportManager ReportManager;
		
		public override void GrindingDoCall()
		{
			// Emptied first, so after a failure the list holds only the reports selected before it
			// in this call.
			superReportTransIds.Clear();
			foreach (SuperReport superReport in superReportsToSelect)
			{
				try
				{
					
					// Uses the report's current ReportEx as is; no getReportInformationEx refresh
					// comes first.
					TransWrapper.selectReportForQA(superReport.ReportEx, Managers.UserId);
					superReportTransIds.Add (superReport.ReportEx.transId);
					Log.logEvent("Selected for Qa");
				}
				catch (Exception e)
				{
					Log.logEvent("Select for Qa failed");
					throw e;
				}
			}
			KeyedList keyedList = new KeyedList();
			keyedList = TransWrapper.getQAReports();
			Managers.ReportManager.GrindPartial(keyedList);
		}
	}
}
