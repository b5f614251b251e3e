/*
 * Stores in Result the list transWrapper.getRoutingSlips returns for the wrapped report, without
 * wrapping its items or replacing a null answer.
 */
using IxneLia.SharedCodeCS.Entity.Reports;
using System.Collections;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportRoutingSlips : AsynchRequestHandler
    {
        public SuperReport superReport;

        public ArrayList Result;

        public override void DoCall()
        {
  
            Result = transWrapper.getRoutingSlips(superReport.Report);
     
        }
    }
}
