/*
 * Fetches the routing slips of order and wraps each one in a SuperRoutingSlip in a new list. A
 * null answer from the service is replaced by an empty list, so Result is never null after DoCall
 * returns normally.
 */
using System.Collections;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetOrderRoutingSlips : AsynchRequestHandler
    {
        public Order order;

        public ArrayList Result;

        public override void DoCall()
        {
            ArrayList srs = new ArrayList();
            ArrayList routingSlips = transWrapper.getOrderRoutingSlips(order);
            if (routingSlips == null)
            {
                routingSlips = new ArrayList();
            }
            foreach (RoutingSlip rs in routingSlips)
            {
                srs.Add(new SuperRoutingSlip(rs));
            }

            this.Result = srs;
        }
    }
}
