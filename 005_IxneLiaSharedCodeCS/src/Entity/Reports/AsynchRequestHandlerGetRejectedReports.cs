/*
 * Declares only an object Result and an empty DoCall, so running it makes no service call and
 * Result stays null.
 */
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetRejectedReports : AsynchRequestHandler
    {
        public object Result;

        public override void DoCall()
        {
        }

    }
}
