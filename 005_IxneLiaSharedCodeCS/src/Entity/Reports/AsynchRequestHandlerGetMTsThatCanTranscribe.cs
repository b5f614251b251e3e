/*
 * Reloads the full report information, then asks TransWrapper for the transcriptionists that match
 * the worktype of the report's voice, and returns them in Result.
 */
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetMTsThatCanTranscribe : AsynchRequestHandler
    {
        public ReportEx report;
        public Transcriptionist[] Result;

        public override void DoCall()
        {
            // The worktype is read from the reloaded report, so it reflects the service's data
            // rather than the caller's copy.
            SuperReport sr = new SuperReport(transWrapper.getReportInformationEx(report));
            Result = TransWrapper.GetTranscriptionistsThatCanTranscribe(sr.ReportEx.voice.worktype);
        }
    }
}
