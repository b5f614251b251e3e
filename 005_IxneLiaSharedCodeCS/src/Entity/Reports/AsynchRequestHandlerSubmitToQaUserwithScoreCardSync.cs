/*
 * Submits each local Word document to a QA reviewer together with its completed score card, then
 * removes the document and its local traces. Before anything is uploaded, the card is loaded from
 * a path beside the document, and it must be present with IsDirty equal to 2; otherwise a
 * ScoreCardException stops the batch. After submitReporttoQAReviewerWithScore returns, the
 * document, its voice and LocalReports entries, its side files and any speech file are removed.
 * Any failure updates the report's failure count, state and message and is rethrown. The finally
 * block always refreshes the QA report list.
 */
using System;
using System.Collections;
using System.IO;


using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;

using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Entity.Score;
using IxneLia.SharedCodeCS.Entity.Downloads;

using IxneLia.SharedCodeCS.Entity.Common;

using IxneLia.SharedCodeCS.Util;


namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class AsynchRequestHandlerSubmitToQaUserwithScoreCardSync : GrindingARH
	{
		/// <summary>
		/// 179,200 bytes; larger documents fail with a 175 KB message.
		/// </summary>
		public const int MaxSubmitSizeBytes = 7 * 1024 * 25;
		public const int MaxSubmissionRetries = 5;
		public ArrayList superReportsToSubmit;
		public int Result;
		public ReportManager ReportManager;
		public int QaUser;

		
		/// <summary>
		/// Left null, the voice lists are not updated after submission.
		/// </summary>
		internal VoiceView voiceView = null;
		public VoiceView VoiceView 
		{
			get{return voiceView;}
			set{voiceView = value;}
		}
		/// <summary>
		/// A no-op without a VoiceView; otherwise each voice that holds sr drops it and raises
		/// OnChanged.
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
						// The document path without its extension, directory kept: "dir\abc.doc"
						// gives "dir\abc", the stem that SuperScoreCard.Load reads from. The path
						// must contain a dot or Remove throws.
						string fileNameScore = superReport.WordDocumentFilename.Remove(superReport.WordDocumentFilename.LastIndexOf("."));

						// A missing card (null) and a card whose IsDirty is not 2 are rejected the
						// same way, before anything is uploaded or deleted.
						SuperScoreCard newSuperScoreCard =  SuperScoreCard.Load(fileNameScore);
						if (newSuperScoreCard == null)
						{
							// This message is short-lived: the catch below overwrites it with
							// "Error: " plus the exception text.
							superReport.SubmissionMessage = "Error: Score Card is incomplete";
							throw new ScoreCardException("Score Card is incomplete. Please complete Score Card before you submit.");
						}

						if (newSuperScoreCard.IsDirty != 2)
						{
							superReport.SubmissionMessage = "Error: Score Card is incomplete";
							throw new ScoreCardException ("Score Card is incomplete. Please complete Score Card before you submit.");
						}

						// The card's ScoreCard goes up with the compressed document in a single
						// call.
						TransWrapper.submitReporttoQAReviewerWithScore(superReport.ReportEx,
							ZipUtil.compress(FileUtil.ReadFile(superReport.WordDocumentFilename)),QaUser,newSuperScoreCard.ScoreCard);
	
						superReport.SubmissionMessage = "Removing from PC";
						//remove from the hard drive
						System.IO.File.Delete(superReport.WordDocumentFilename);
	
						//remove the doc from voice local reports
						RemoveReportFromVoiceLocalReports(superReport);
						//remove from the report manager
						this.ReportManager.LocalReports.Remove(superReport);

						// Unlike the load path above, this stem is rebuilt from the bare file name
						// under CommonApplicationData\IxneLia\LocalReports, where the .score and
						// .report side files are removed if present.
						string fileName = superReport.ReportEx.origWordDocFileName.Remove(superReport.ReportEx.origWordDocFileName.LastIndexOf("."));
						fileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + fileName);

						if(File.Exists(fileName + ".score"))
						{
							File.Delete(fileName + ".score");
						}
						if(File.Exists(fileName + ".report"))
						{
							File.Delete(fileName + ".report");
						}

						//delete the speech file
						if(superReport.ReportEx.srFlag ==1)
						{
							// Reports with srFlag 1 also lose their speech file, when one exists
							// at the derived path.
							VoiceHelperSpeach vc=new VoiceHelperSpeach();
							if(System.IO.File.Exists(vc.getVoiceFileNameFromReportDoumentName(superReport)))
								System.IO.File.Delete(vc.getVoiceFileNameFromReportDoumentName(superReport));
						}
						Log.logEvent("Submission complete: " + superReport.WordDocumentFilename + " - " + superReport.SubmissionState.ToString());

						superReport.SubmissionMessage = "Submission complete";
					}
					catch (Exception e)
					{
						// Score card rejections count toward MaxSubmissionRetries like upload
						// errors; the fifth failure sets FailedToSubmit.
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
				// Refreshes the QA report list after both a completed and a failed batch.
				KeyedList keyedList = new KeyedList();
				keyedList = TransWrapper.getQAReports();
				Managers.ReportManager.GrindPartial(keyedList);
			}

		}
	}
}
