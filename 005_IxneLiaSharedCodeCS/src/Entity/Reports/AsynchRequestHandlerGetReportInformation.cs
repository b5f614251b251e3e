/*
 * Loads full report information, wraps it in a SuperReport, links it to the user's relationships
 * through ReportManager and stores it in Result. If the service returns null, Result is null and
 * no linking happens.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportInformation : AsynchRequestHandler
    {
        public ReportEx report;

        public SuperReport Result;
        public SuperUserRelationships UserRelationships;
        public int UserId;
        public ReportManager ReportManager;

        public override void DoCall()
        {
            ReportEx rfi = transWrapper.getReportInformationEx(report);
            if (rfi != null)
            {
                SuperReport superReport = new SuperReport(rfi);
                // LinkReportsToRelationships takes a list, so the single report goes into a
                // one-element list and is read back from index 0 afterwards.
                ArrayList superReports = new ArrayList();
                superReports.Add(superReport);
                ReportManager.LinkReportsToRelationships(superReports, UserRelationships, UserId);
                Result = (SuperReport)superReports[0];
            }
            else
            {
                Result = null;
            }
        }
    }
}
