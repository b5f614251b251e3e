/*
 * Submits each local Word document to a chosen QA user (QaUser), then clears all local state tied
 * to it. That state is the document, its entries in the attached VoiceView and
 * ReportManager.LocalReports, its .score and .report side files under the common application data
 * folder and, when srFlag is 1, its speech file. Cleanup starts only after submitReportforQA
 * returns. A failure anywhere in the item updates its failure count, state and message and is
 * rethrown, ending the batch, and the finally block refreshes the QA report list in every case.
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
	public class AsynchRequestHandlerSubmitToQaUserSync : GrindingARH
	{
		/// <summary>
		/// 7 * 1024 * 25 = 179,200 bytes, reported to the user as 175 KB.
		/// </summary>
		public const int MaxSubmitSizeBytes = 7 * 1024 * 25;
		public const int MaxSubmissionRetries = 5;
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int QaUser;

		
		/// <summary>
		/// When left null, the voice lists are not touched during cleanup.
		/// </summary>
		internal VoiceView voiceView = null;
		public VoiceView VoiceView 
		{
			get{return voiceView;}
			set{voiceView = value;}
		}
		/// <summary>
		/// Does nothing without a VoiceView; otherwise each voice holding sr loses it and fires
		/// OnChanged, while other voices stay silent.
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
						// QaUser is passed as the receiving QA user; the document travels
						// compressed with ZipUtil.
						TransWrapper.submitReportforQA(superReport.ReportEx,
							ZipUtil.compress(FileUtil.ReadFile(superReport.WordDocumentFilename)),QaUser);
	
						superReport.SubmissionMessage = "Removing from PC";
						//remove from the hard drive
						System.IO.File.Delete(superReport.WordDocumentFilename);
	
						//remove the doc from voice local reports
						RemoveReportFromVoiceLocalReports(superReport);
						//remove from the report manager
						this.ReportManager.LocalReports.Remove(superReport);

						// Strips the extension from the name stored before upload, so "abc.doc"
						// becomes "abc", then roots it at
						// CommonApplicationData\IxneLia\LocalReports. The name must contain a dot,
						// since Remove throws for the -1 that LastIndexOf returns otherwise.
						string fileNameScore = superReport.ReportEx.origWordDocFileName.Remove(superReport.ReportEx.origWordDocFileName.LastIndexOf("."));
						fileNameScore = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + fileNameScore);

						// Each side file is deleted only if present, so a report without a score
						// or saved report file passes silently.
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
							// Only reports with srFlag 1 have a speech file removed; its path is
							// derived from the report's document name.
							VoiceHelperSpeach vc=new VoiceHelperSpeach();
							if(System.IO.File.Exists(vc.getVoiceFileNameFromReportDoumentName(superReport)))
								System.IO.File.Delete(vc.getVoiceFileNameFromReportDoumentName(superReport));
						}
						Log.logEvent("Submission complete: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

						superReport.SubmissionMessage = "Submission complete";
					}
					catch (Exception e)
					{
						// Reaching MaxSubmissionRetries (5) failures sets FailedToSubmit; the
						// exception is rethrown on every attempt, so the batch stops at this
						// report.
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
