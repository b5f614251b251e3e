/*
 * Updates an order through the service and wraps the returned order in Result. Then, unless
 * cancellation was requested meanwhile, it sends one routing slip per physician in routingSlips
 * for that order through createOrderRoutingSlips.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerUpdateOrder : AsynchRequestHandler
    {
        public SuperOrder superOrder;
        public ArrayList routingSlips;

        public SuperOrder Result;

        public override void DoCall()
        {
            // Result is set before the cancellation check, so a cancelled request keeps the
            // updated order in Result but sends no slips.
            Result = new SuperOrder(transWrapper.updateOrder(superOrder.order));
            if (Status == Statuses.Cancelling)
            {
                throw new RequestCancelledException();
            }

            if (routingSlips != null)
            {
                // One slip per list entry, so three physicians give a three-element array and an
                // empty list sends a zero-length array. Items must be SuperPhysician instances.
                RoutingSlip[] rs = new RoutingSlip[routingSlips.Count];
                int i = 0;

                foreach (SuperPhysician sp in routingSlips)
                {
                    rs[i] = new RoutingSlip();
                    rs[i].physician = sp.Physician;
                    rs[i].transAccount = Result.order.transAccount;
                    // Unlike the create handler, each slip here also copies the physician's
                    // physicianType.
                    rs[i].physicianType = sp.Physician.physicianType;
                    i++;
                }

                transWrapper.createOrderRoutingSlips(rs, Result.order);
            }
        }
    }
}
