/*
 * Sends each local Word document to the QA reviewer QaUser with
 * submitReporttoQAReviewerWithoutScore, so no score card is read or sent. After the upload
 * returns, the document is deleted and removed from the VoiceView voices and
 * ReportManager.LocalReports. Its .score and .report side files and, for srFlag 1, its speech file
 * are then removed. The first failure records the error on the report, counts toward its retry
 * limit and is rethrown. The finally block refreshes the QA report list through GrindPartial
 * either way.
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
	public class AsynchRequestHandlerSubmitToQaUserWithoutScoreSync : GrindingARH
	{
		/// <summary>
		/// 179,200 bytes (7 * 1024 * 25); the size error reports 175 KB.
		/// </summary>
		public const int MaxSubmitSizeBytes = 7 * 1024 * 25;
		public const int MaxSubmissionRetries = 5;
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int QaUser;

		
		/// <summary>
		/// Null by default; without a VoiceView the per-voice removal is skipped.
		/// </summary>
		internal VoiceView voiceView = null;
		public VoiceView VoiceView 
		{
			get{return voiceView;}
			set{voiceView = value;}
		}
		/// <summary>
		/// Walks every voice and, only where sr is present, removes it and raises OnChanged so
		/// listeners see the change.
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
						// The compressed file bytes and QaUser go up together; ReportEx already
						// carries the bare file name set just above.
						TransWrapper.submitReporttoQAReviewerWithoutScore(superReport.ReportEx,
							ZipUtil.compress(FileUtil.ReadFile(superReport.WordDocumentFilename)),QaUser);
	
						// Nothing local is removed unless the upload call returned without
						// throwing.
						superReport.SubmissionMessage = "Removing from PC";
						//remove from the hard drive
						System.IO.File.Delete(superReport.WordDocumentFilename);
	
						//remove the doc from voice local reports
						RemoveReportFromVoiceLocalReports(superReport);
						//remove from the report manager
						this.ReportManager.LocalReports.Remove(superReport);

						// The stem comes from the bare name, so "abc.doc" leads to
						// CommonApplicationData\IxneLia\LocalReports\abc plus each extension. A
						// name without a dot makes Remove throw.
						string fileNameScore = superReport.ReportEx.origWordDocFileName.Remove(superReport.ReportEx.origWordDocFileName.LastIndexOf("."));
						fileNameScore = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + fileNameScore);

						// Missing side files are skipped; those present are deleted along with the
						// document.
						if(File.Exists(fileNameScore + ".score"))
						{
							File.Delete(fileNameScore + ".score");
						}
						if(File.Exists(fileNameScore + ".report"))
						{
							File.Delete(fileNameScore + ".report");
						}

						//delete the speech file
						if(superReport.ReportEx.srFlag ==1)
						{
							// The speech file path is derived from the report and deleted only
							// when it exists.
							VoiceHelperSpeach vc=new VoiceHelperSpeach();
							if(System.IO.File.Exists(vc.getVoiceFileNameFromReportDoumentName(superReport)))
								System.IO.File.Delete(vc.getVoiceFileNameFromReportDoumentName(superReport));
						}
						Log.logEvent("Submission complete: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

						superReport.SubmissionMessage = "Submission complete";
					}
					catch (Exception e)
					{
						// After five failures (MaxSubmissionRetries) the state becomes
						// FailedToSubmit; the message always shows the latest error text.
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
				// Runs even after a rethrow, so the QA list is refreshed after partial batches
				// too.
				KeyedList keyedList = new KeyedList();
				keyedList = TransWrapper.getQAReports();
				Managers.ReportManager.GrindPartial(keyedList);
			}

		}
	}
}
