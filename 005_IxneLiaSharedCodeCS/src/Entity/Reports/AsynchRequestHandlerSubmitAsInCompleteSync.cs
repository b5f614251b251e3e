/*
 * Uploads each local Word document as an incomplete report, then removes every local trace of it:
 * the document file, its entry in ReportManager.LocalReports and, for reports with srFlag 1, the
 * speech file. The steps are ordered so local data is deleted only after submitReportInComplete
 * returns. A failure sets an error message on the report, counts toward its retry limit and is
 * rethrown, which stops the rest of the batch. Unlike the grinding handlers, no QA report refresh
 * follows.
 */
using System;
using System.Collections;

using IxneLia.SharedCode2;

using IxneLia.SharedCodeCS.WebService;


namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class AsynchRequestHandlerSubmitAsInCompleteSync : AsynchRequestHandler
	{
		/// <summary>
		/// 7 * 1024 * 25 = 179,200 bytes; the error text divides by 1024 and reports 175 KB.
		/// </summary>
		public const int MaxSubmitSizeBytes = 7 * 1024 * 25;
		public const int MaxSubmissionRetries = 5;
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public override void DoCall()
		{
			foreach (SuperReport superReport in superReportsToSubmit)
			{
				try
				{
					Log.logEvent("Submitting document Async: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

					superReport.SubmissionMessage = "Submitting";

					// A locked document is rejected before any read or upload is attempted.
					if (FileUtil.IsLocked(superReport.WordDocumentFilename))
						throw new Exception("Document is locked " + superReport.WordDocumentFilename);

					if (FileUtil.GetFileSize(superReport.WordDocumentFilename) > MaxSubmitSizeBytes)
						throw new Exception("Document is larger than maximum size of " + (MaxSubmitSizeBytes /1024) + " KB");

					TransWrapper.submitReportInComplete(superReport.ReportEx,
						ZipUtil.compress(FileUtil.ReadFile(superReport.WordDocumentFilename)));

					// Reached only after the upload returns, so a failed upload leaves the
					// document on disk for a later attempt.
					superReport.SubmissionMessage = "Removing from PC";
					//remove from the hard drive
					System.IO.File.Delete(superReport.WordDocumentFilename);
	
					//remove from the report manager
					this.ReportManager.LocalReports.Remove(superReport);

					//delete the speech file
					if(superReport.ReportEx.srFlag ==1)
					{
						VoiceHelperSpeach vc=new VoiceHelperSpeach();
						if(System.IO.File.Exists(vc.getVoiceFileNameFromReportDoumentName(superReport)))
							System.IO.File.Delete(vc.getVoiceFileNameFromReportDoumentName(superReport));
					}
					Log.logEvent("Submission complete: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

					superReport.SubmissionMessage = "Submission complete";
				}
				catch (Exception e)
				{
					// Once the count reaches MaxSubmissionRetries (5), SubmissionState becomes
					// FailedToSubmit; earlier failures leave the state untouched, and the
					// exception is rethrown each time.
					superReport.submissionFailureCount++;
					Log.logEvent ("Attempt " + superReport.SubmissionFailureCount + ":  Error submitting report " +
						superReport.WordDocumentFilename + " - " + e.ToString());
					if (superReport.SubmissionFailureCount >= MaxSubmissionRetries)
					{
						superReport.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;
					}

					superReport.SubmissionMessage = "Error: " + e.Message;
					throw e;
				}
			}
		}
	}
}
