/*
 * Submits each local Word document to MT. After the lock and size checks it records the bare file
 * name on ReportEx, uploads the compressed file with submitReporttoMT, then deletes the document
 * and drops the report from ReportManager.LocalReports. The first failure updates the report's
 * failure count, state and message and is rethrown, ending the batch. The finally block refreshes
 * the QA report list through GrindPartial whether the batch succeeded or not.
 */
using System;
using System.Collections;
using System.IO;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Common;

using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class AsynchRequestHandlerSubmitToMtSync : GrindingARH
	{
		/// <summary>
		/// 179,200 bytes (7 * 1024 * 25); the rejection message shows this as 175 KB after integer
		/// division.
		/// </summary>
		public const int MaxSubmitSizeBytes = 7 * 1024 * 25;
		public const int MaxSubmissionRetries = 5;
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;

		public override void GrindingDoCall()
		{
			try
			{
				foreach (SuperReport superReport in superReportsToSubmit)
				{
					try
					{
						Log.logEvent("Submitting document Async: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

						superReport.SubmissionMessage = "Submitting";

						if (FileUtil.IsLocked(superReport.WordDocumentFilename))
							throw new Exception("Document is locked " + superReport.WordDocumentFilename);

						if (FileUtil.GetFileSize(superReport.WordDocumentFilename) > MaxSubmitSizeBytes)
							throw new Exception("Document is larger than maximum size of " + (MaxSubmitSizeBytes /1024) + " KB");

						// Only the name is kept, so "reports\abc.doc" becomes "abc.doc"; it is set
						// before the upload that carries ReportEx.
						superReport.ReportEx.origWordDocFileName = Path.GetFileName(superReport.WordDocumentFilename);

						TransWrapper.submitReporttoMT(superReport.ReportEx,
							ZipUtil.compress(FileUtil.ReadFile(superReport.WordDocumentFilename)));

						// Runs only once submitReporttoMT has returned, so a failed upload keeps
						// the document and its LocalReports entry.
						superReport.SubmissionMessage = "Removing from PC";
						//remove from the hard drive
						System.IO.File.Delete(superReport.WordDocumentFilename);
	
						//remove from the report manager
						this.ReportManager.LocalReports.Remove(superReport);
	

						Log.logEvent("Submission complete: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

						superReport.SubmissionMessage = "Submission complete";
					}
					catch (Exception e)
					{
						// Five failed attempts (MaxSubmissionRetries) move the report to
						// FailedToSubmit; the message shows the latest error.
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
			finally
			{
				KeyedList keyedList = new KeyedList();
				keyedList = TransWrapper.getQAReports();
				Managers.ReportManager.GrindPartial(keyedList);
			}
		}
	}
}
