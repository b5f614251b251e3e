/*
 * Passes the source MRN, the target MRN and the account name to transWrapper.mergePatientMrn in
 * that order. The handler produces no result.
 */
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerMergePatient : AsynchRequestHandler
    {
        public string mergeFromMrn;
        public string mergeToMrn;
        public string transAccount;
        public override void DoCall()
        {
            transWrapper.mergePatientMrn(mergeFromMrn, mergeToMrn, transAccount);
        }
    }
}
