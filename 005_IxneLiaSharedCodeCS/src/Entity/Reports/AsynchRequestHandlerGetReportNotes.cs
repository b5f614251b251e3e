/*
 * Holds a SuperReport and an object Result, but DoCall is empty, so no notes are fetched and
 * Result stays null.
 */
using System;

using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportNotes : AsynchRequestHandler
    {
        public SuperReport report;
        public Object Result;

        public override void DoCall()
        {
        }
    }
}
