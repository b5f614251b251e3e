/*
 * Loads the order that matches superOrder.order and wraps it in a new SuperOrder in Result.
 */
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetOrder : AsynchRequestHandler
    {
        public SuperOrder superOrder;

        public SuperOrder Result;

        public override void DoCall()
        {
            try
            {
                Result = new SuperOrder(transWrapper.getOrder(superOrder.order));
            }
            catch (IdDoesNotExistException)
            {
                // An IdDoesNotExistException becomes a null Result instead of an error. Any other
                // exception still reaches the caller.
                Result = null;
            }
        }
    }
}
