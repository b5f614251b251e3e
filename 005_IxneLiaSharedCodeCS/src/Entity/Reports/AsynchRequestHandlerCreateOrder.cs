/*
 * Creates an order through the service and wraps the returned order in Result. Then, unless
 * cancellation was requested in the meantime, it registers one routing slip per physician in
 * routingSlips against that created order.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerCreateOrder : AsynchRequestHandler
    {
        public SuperOrder superOrder;
        public ArrayList routingSlips;

        public SuperOrder Result;

        public override void DoCall()
        {
            // Result is assigned before the cancellation check, so a cancelled request still
            // leaves the created order in Result but sends no routing slips.
            Result = new SuperOrder(transWrapper.createOrder(superOrder.order));
            if (Status == Statuses.Cancelling)
            {
                throw new RequestCancelledException();
            }

            if (routingSlips != null)
            {
                // Each slip takes the account of the order returned by the service. For example,
                // two physicians give a two-element array, and an empty list still sends a
                // zero-length array.
                RoutingSlip[] rs = new RoutingSlip[routingSlips.Count];
                int i = 0;

                // Items are cast to SuperPhysician, so routingSlips must hold only that type.
                foreach (SuperPhysician sp in routingSlips)
                {
                    rs[i] = new RoutingSlip();
                    rs[i].physician = sp.Physician;
                    rs[i].transAccount = Result.order.transAccount;
                    i++;
                }

                transWrapper.createOrderRoutingSlips(rs, Result.order);
            }
        }
    }
}
