/*
 * Downloads the file of report reportId under account in reportFormat and stores its bytes in
 * Result.
 */
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetReportFile : AsynchRequestHandler
    {
        public string account;
        public int reportId;
        public int reportFormat;
        public byte[] Result;

        public override void DoCall()
        {
            // The service method takes the id first, then the account, then the format.
            Result = transWrapper.getReportFile(reportId, account, reportFormat);
        }
    }
}
