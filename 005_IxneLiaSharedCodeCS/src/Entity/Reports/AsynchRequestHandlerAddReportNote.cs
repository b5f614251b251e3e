/*
 * Inserts a note on the wrapped report through transWrapper.InsertReportNoteEx and keeps the note
 * the service returns in Result.
 */
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerAddReportNote : AsynchRequestHandler
    {
        public SuperReport superReport;
        public ReportNote reportNote;
        public int privacyLevel;

        public ReportNote Result;

        public override void DoCall()
        {
            // Passes the inner report rather than the SuperReport wrapper, together with the
            // privacy level the caller set.
            Result = transWrapper.InsertReportNoteEx(superReport.report, reportNote, privacyLevel);
        }
    }
}
