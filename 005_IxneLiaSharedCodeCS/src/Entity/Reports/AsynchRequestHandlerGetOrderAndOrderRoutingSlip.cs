/*
 * Loads an order, then its routing slips. The order is wrapped in Result and each slip in a
 * SuperRoutingSlip inside ResultRoutingSlip, with a cancellation check between the two service
 * calls.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetOrderAndOrderRoutingSlip : AsynchRequestHandler
    {
        public SuperOrder superOrder;

        public SuperOrder Result;
        public ArrayList ResultRoutingSlip;
        public override void DoCall()
        {
            try
            {
                Result = new SuperOrder(transWrapper.getOrder(superOrder.order));
                if (Status == Statuses.Cancelling)
                {
                    // The catch below does not cover RequestCancelledException, so a cancelled
                    // request leaves Result set and ResultRoutingSlip untouched.
                    throw new RequestCancelledException();
                }
                ArrayList srs = new ArrayList();
                // The slips are looked up with the requested order, not Result.order. A null
                // answer leaves ResultRoutingSlip as an empty list.
                ArrayList rs = transWrapper.getOrderRoutingSlips(superOrder.order);
                if (rs != null)
                {
                    foreach (RoutingSlip r in rs)
                    {
                        srs.Add(new SuperRoutingSlip(r));
                    }
                }

                ResultRoutingSlip = srs;
            }
            catch (IdDoesNotExistException)
            {
                Result = null;
                // On a missing id, callers get a null Result but a non-null, empty slip list they
                // can iterate without a check.
                ResultRoutingSlip = new ArrayList();
            }
        }
    }
}
