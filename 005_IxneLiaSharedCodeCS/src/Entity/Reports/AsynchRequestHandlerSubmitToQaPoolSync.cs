/*
 * Submits each local Word document to the QA pool. Once the upload succeeds, it removes the
 * document from disk, from each SuperVoice in the attached VoiceView that holds it, and from
 * ReportManager.LocalReports. The batch stops at the first failure, which updates the report's
 * failure count, state and message before being rethrown. The finally block then refreshes the QA
 * report list through GrindPartial in every case.
 */
using System;
using System.Collections;
using System.IO;


using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;

using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Entity.Downloads;

using IxneLia.SharedCodeCS.Entity.Common;

using IxneLia.SharedCodeCS.Util;


namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class AsynchRequestHandlerSubmitToQaPoolSync : GrindingARH
	{
		/// <summary>
		/// 179,200 bytes; files larger than this are rejected before upload with a "175 KB"
		/// message.
		/// </summary>
		public const int MaxSubmitSizeBytes = 7 * 1024 * 25;
		public const int MaxSubmissionRetries = 5;
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int QaUser;

		
		/// <summary>
		/// Optional; while it is null, submission skips the per-voice cleanup.
		/// </summary>
		internal VoiceView voiceView = null;
		public VoiceView VoiceView 
		{
			get{return voiceView;}
			set{voiceView = value;}
		}
		/// <summary>
		/// Removes sr from the LocalSuperReports of each voice that holds it and raises that
		/// voice's OnChanged so its listeners update; voices without sr are left alone and raise
		/// nothing.
		/// </summary>
		internal void RemoveReportFromVoiceLocalReports(SuperReport sr)
		{
			if(this.voiceView == null)
				return;

			//remove the report from voice local reports
			foreach (SuperVoice superVoice in voiceView)
			{
				if(superVoice.LocalSuperReports.Contains(sr))
				{
					superVoice.LocalSuperReports.Remove(sr);
					superVoice.OnChanged(EventArgs.Empty);
				}
			}

		}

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


						superReport.ReportEx.origWordDocFileName = Path.GetFileName(superReport.WordDocumentFilename);
						// The final argument is the literal 0, where the QA-user handler passes
						// its QaUser field.
						TransWrapper.submitReportforQA(superReport.ReportEx,
							ZipUtil.compress(FileUtil.ReadFile(superReport.WordDocumentFilename)),0);
	
						// Cleanup starts only after the upload returns: the file is deleted first,
						// then the voice lists and LocalReports are updated.
						superReport.SubmissionMessage = "Removing from PC";
						//remove from the hard drive
						System.IO.File.Delete(superReport.WordDocumentFilename);
	
						//remove the doc from voice local reports
						RemoveReportFromVoiceLocalReports(superReport);
						//remove from the report manager
						this.ReportManager.LocalReports.Remove(superReport);

						Log.logEvent("Submission complete: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

						superReport.SubmissionMessage = "Submission complete";
					}
					catch (Exception e)
					{
						// Five failed attempts (MaxSubmissionRetries) move the report to
						// FailedToSubmit; the exception still propagates on every attempt.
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
				// If getQAReports or GrindPartial throws here, that exception replaces any one
				// already propagating from the loop.
				KeyedList keyedList = new KeyedList();
				keyedList = TransWrapper.getQAReports();
				Managers.ReportManager.GrindPartial(keyedList);
			}

		}
	}
}
