/*
 * Holds a SuperReportWorktype and an ArrayList Result, but DoCall is empty, so Result stays null.
 */
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetWorktype : AsynchRequestHandler
    {
        public SuperReportWorktype superReportWorktype;

        public System.Collections.ArrayList Result;

        public override void DoCall()
        {
        }
    }
}
