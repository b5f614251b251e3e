/*
 * Reloads the report and honours a pending cancellation. It then asks getQAReason for the notes
 * tied to the report's global trans id under the fixed qaTypeIndicator and stores them in
 * QAManagementNotes.
 */
using System;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportRejectQAManagementNotes : AsynchRequestHandler
    {
        public ReportEx report;
        public string QAManagementNotes;
        private int qaTypeIndicator = 3;

        public override void DoCall()
        {
            SuperReport sr = new SuperReport(transWrapper.getReportInformationEx(report));
            if (this.Status == AsynchRequestHandler.Statuses.Cancelling)
            {
                throw new RequestCancelledException();
            }

            // The id is taken from the reloaded report and converted to int. Unlike the MT notes
            // handler, the indicator here is the fixed field, not the report's own
            // QATypeIndicator.
            QAManagementNotes = transWrapper.getQAReason(qaTypeIndicator, Convert.ToInt32(sr.ReportEx.globalTelsarixTransId));
        }
    }
}
