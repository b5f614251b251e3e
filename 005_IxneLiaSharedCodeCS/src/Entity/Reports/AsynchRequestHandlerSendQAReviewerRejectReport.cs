/*
 * Sends each queued report to the QA reviewer QaUserId through SendQAReviewerForRejectReport. It
 * stops at the first failure, which is logged and rethrown. The finally block always refreshes the
 * QA report list through GrindPartial.
 */
using System;
using System.Collections;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Common;

using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class AsynchRequestHandlerSendQAReviewerRejectReport : GrindingARH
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
						// getReportInformationEx replaces ReportEx, so the locally entered
						// MTScoreCardNotes are saved here and copied back onto the fresh object
						// before sending; otherwise the refresh would drop them.
						string mTComment = superReport.ReportEx.MTScoreCardNotes;
						superReport.ReportEx = TransWrapper.getReportInformationEx(superReport.ReportEx);
						superReport.ReportEx.MTScoreCardNotes = mTComment;

						TransWrapper.SendQAReviewerForRejectReport(superReport.ReportEx, QaUserId);
						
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
