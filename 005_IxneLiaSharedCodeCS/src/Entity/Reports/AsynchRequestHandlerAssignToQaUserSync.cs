/*
 * Reserves each report in superReportsToSubmit for the QA user QaUserId. Each report's ReportEx is
 * first replaced with fresh server information and then reserved. The first failure stops the loop
 * and propagates. Whatever happens, the finally block fetches the QA report list and hands it to
 * the report manager's GrindPartial.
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
	public class AsynchRequestHandlerAssignToQaUserSync : GrindingARH
	{
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int QaUserId;
		public override void GrindingDoCall()
		{
			try
			{
				try
				{
					foreach (SuperReport superReport in superReportsToSubmit)
					{
						try
						{
							superReport.ReportEx = TransWrapper.getReportInformationEx(superReport.ReportEx);

							TransWrapper.reserveForQA(superReport.ReportEx, QaUserId);
						
							Log.logEvent("Assign to QA User");
						}
						catch (Exception e)
						{
							Log.logEvent("Assign to QA User failed");
							throw e;
						}
					}
				}
				catch(Exception ex)
				{
					// A failure on one report passes through both catch blocks, so it is logged
					// twice before it propagates.
					Log.logEvent("Assign to QA User failed");
					throw ex;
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
