/*
 * Hands each queued report to the MT user given by MTUserId, FirstName and LastName. The report's
 * ReportEx is refreshed from the server, its transcriptionist is set, and the result is sent with
 * sendReporttoMT. The first failure ends the loop and propagates, and the finally block refreshes
 * the QA report list regardless.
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
	public class AsynchRequestHandlerSendToMtSync : GrindingARH
	{
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int MTUserId;
		public string FirstName;
		public string LastName;
		public override void GrindingDoCall()
		{
			try
			{
				foreach (SuperReport superReport in superReportsToSubmit)
				{
					try
					{
						superReport.ReportEx = TransWrapper.getReportInformationEx(superReport.ReportEx);
						// Set after the refresh above, which would otherwise replace these values;
						// the id goes out as the decimal text of MTUserId.
						superReport.ReportEx.transcriptionist.id = MTUserId.ToString();
						superReport.ReportEx.transcriptionist.firstName = FirstName;
						superReport.ReportEx.transcriptionist.lastName = LastName;
						TransWrapper.sendReporttoMT(superReport.ReportEx);
						
						Log.logEvent("Send to MT");
					}
					catch (Exception e)
					{
						Log.logEvent("Send to MT failed");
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
