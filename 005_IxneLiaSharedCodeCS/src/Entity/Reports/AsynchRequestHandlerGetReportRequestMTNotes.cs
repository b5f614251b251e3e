/*
 * Reloads the report and honours a pending cancellation, then stores in MTNotes the text
 * getQAReason returns for the reloaded report.
 */
using System;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportRequestMTNotes : AsynchRequestHandler
    {
        public ReportEx report;
        public string MTNotes;

        public override void DoCall()
        {
            SuperReport sr = new SuperReport(transWrapper.getReportInformationEx(report));
            if (this.Status == AsynchRequestHandler.Statuses.Cancelling)
            {
                throw new RequestCancelledException();
            }

            // Both the report's own QATypeIndicator and its global trans id come from the reloaded
            // copy. That means they reflect the service's current data, not the caller's object.
            MTNotes = transWrapper.getQAReason(sr.ReportEx.QATypeIndicator, Convert.ToInt32(sr.ReportEx.globalTelsarixTransId));         
        }
    }
}
