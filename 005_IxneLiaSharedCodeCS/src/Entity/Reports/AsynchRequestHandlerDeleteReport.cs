/*
 * Passes the inner report of superReport to transWrapper.PurgeTransThread. The handler has no
 * result field, so finishing without an exception is all a caller sees.
 */
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Entity.Worktypes;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
    public class AsynchRequestHandlerDeleteReport : AsynchRequestHandler
    {
        public SuperReport superReport;

        public override void DoCall()
        {
            transWrapper.PurgeTransThread(superReport.report);
        }
    }
}
