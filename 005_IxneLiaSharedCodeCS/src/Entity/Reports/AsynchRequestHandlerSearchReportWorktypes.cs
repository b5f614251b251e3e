/*
 * Searches report worktypes and wraps each ReportWorktype in a new SuperReportWorktype inside
 * Result.
 */
using System.Collections;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerSearchReportWorktypes : AsynchRequestHandler
    {
        public ReportWorktypeSearchCriteria worktypeSearchCriteria;

        public ArrayList Result;

        public override void DoCall()
        {
            // Unlike the other search handlers here, it sets no row limit and passes the caller's
            // criteria unchanged.
            ArrayList results = new ArrayList();
            ArrayList reportWorktypes = transWrapper.SearchReportWorktypes(worktypeSearchCriteria);
            foreach (ReportWorktype reportWorktype in reportWorktypes)
                results.Add(new SuperReportWorktype(reportWorktype));
            this.Result = results;
        }
    }
}
