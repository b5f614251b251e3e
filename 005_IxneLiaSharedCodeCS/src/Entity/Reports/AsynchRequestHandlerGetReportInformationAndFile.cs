/*
 * Loads report information and stops with RequestCancelledException if cancellation was requested
 * meanwhile. Otherwise it downloads the report file in reportFormat and attaches its bytes to the
 * SuperReport it stores in Result.
 */
using System;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportInformationAndFile : AsynchRequestHandler
    {
        public ReportEx report;
        public int reportFormat;
        public bool forQA = false;

        public SuperReport Result;

        public override void DoCall()
        {
            SuperReport sr = new SuperReport(transWrapper.getReportInformationEx(report));
            if (this.Status == AsynchRequestHandler.Statuses.Cancelling)
            {
                throw new RequestCancelledException();
            }
            
            // The id and the account come from the caller's report, not the reloaded one. The id
            // is converted to int for getReportFile.
            sr.wordDocumentUnsavedBytes = transWrapper.getReportFile(Convert.ToInt32(report.id), report.transAccount, reportFormat);
                    
            Result = sr;
        }
    }
}
