/*
 * Passes the caller's productivity search criteria to transWrapper.getMyProductivity and stores
 * the string it returns in Result.
 */
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetMyProductivity : AsynchRequestHandler
    {
        public ProductivitySearchCriteria productivitySearchCriteria;

        public string Result;

        public override void DoCall()
        {
            Result = transWrapper.getMyProductivity(productivitySearchCriteria);
        }
    }
}
