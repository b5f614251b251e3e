/*
 * Rejects each report in superReportsToReject with the same reason. It then reloads the QA
 * management reports and passes them to Managers.ReportManager.GrindPartialQAManagement.
 */
using System;
using System.Collections;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerRejectReport : AsynchRequestHandler
    {
        public ArrayList superReportsToReject;
        public string reason;

        public override void DoCall()
        {
           foreach (SuperReport sr in superReportsToReject)
           {                              
              try
              {                 
                 transWrapper.RejectReport(sr.Report, reason);
                 Log.logEvent("Reject the Report");
             }
             catch (Exception ex)
             {
                Log.logEvent("Reject the Report failed");
                // The rethrow leaves the loop and skips the refresh below, because that refresh is
                // not in a finally block. Reports rejected earlier stay rejected.
                throw ex;
             }
          }

            // Reached only when every rejection succeeded, unlike the incomplete-marking handler,
            // which refreshes in a finally block.
            KeyedList reviewPoolsuperReports = new KeyedList();
            reviewPoolsuperReports = TransWrapper.getQAManagementReports();
            Managers.ReportManager.GrindPartialQAManagement(reviewPoolsuperReports);
        }
    }
}
