/*
 * Holds a SuperOrder, a RoutingSlip array and an ArrayList Result, but DoCall is empty, so Result
 * stays null.
 */
using System.Collections;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerUpdateOrderRoutingSlips : AsynchRequestHandler
    {
        public SuperOrder superOrder;
        public RoutingSlip[] routingSlips;

        public ArrayList Result;

        public override void DoCall()
        {
        }
    }
}
