/*
 * Searches orders with the caller's criteria and wraps each Order found in a new SuperOrder inside
 * Result.
 */
using System.Collections;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerSearchOrders : AsynchRequestHandler
    {
        public OrderSearchCriteria orderSearchCriteria;

        public ArrayList Result;

        public override void DoCall()
        {
            // Writes 300 into the caller's own criteria object, overriding any maxRows it set. The
            // change stays visible to the caller after the call.
            orderSearchCriteria.maxRows = 300;
            ArrayList results = new ArrayList();
            ArrayList orders = transWrapper.searchOrders(orderSearchCriteria);
            foreach (Order order in orders)
                results.Add(new SuperOrder(order));
            this.Result = results;
        }
    }
}
