/*
 * Marks each report in superReportsToSubmit as incomplete on the service and records its trans id
 * in superReportTransIds. Afterwards it always reloads the QA report pool and passes it to
 * Managers.ReportManager.GrindPartial, whether or not a report failed.
 */
using System;
using System.Collections;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerMarkAsInCompleteSync : GrindingARH
    {
        public ArrayList superReportTransIds = new ArrayList();

        public ArrayList superReportsToSubmit;

        public int Result;
        public ReportManager ReportManager;

        public override void GrindingDoCall()
        {
            try
            {
                foreach (SuperReport sr in superReportsToSubmit)
                {
                    try
                    {
                        // The report is reloaded before it is sent, and the refreshed ReportEx
                        // replaces the copy held in the caller's SuperReport.
                        sr.ReportEx = TransWrapper.getReportInformationEx(sr.ReportEx);
                        TransWrapper.sendReportInComplete(sr.ReportEx);
                        superReportTransIds.Add(sr.ReportEx.transId);
                        Log.logEvent("Mark as Incomplete");
                    }
                    catch (Exception ex)
                    {
                        Log.logEvent("Mark as Incomplete failed");
                        // The rethrow ends the loop. Reports before the failing one stay marked
                        // and recorded, and later ones are not sent.
                        throw ex;
                    }
                }
            }
            finally
            {
                // Runs even after a failure or a null superReportsToSubmit, so the regrind sees
                // the reports that were already marked.
                KeyedList reviewPoolsuperReports = new KeyedList();
                reviewPoolsuperReports = TransWrapper.getQAReports();
                Managers.ReportManager.GrindPartial(reviewPoolsuperReports);
            }
        }
    }
}
