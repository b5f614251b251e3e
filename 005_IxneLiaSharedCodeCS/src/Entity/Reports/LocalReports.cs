using System;
using System.IO;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.WordController2.Enumerations;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// The reports kept on this PC: one Word document each in ReportDirectory, not yet submitted.
	/// Each report is its own key, so the same report object cannot be listed twice. Add and
	/// Remove raise RowInserted and RowDeleted.
	/// </summary>
	public class LocalReports : View
	{
		internal string reportDirectory = null;
		internal WordController2.WordController2 wordController = null;

		public string ReportDirectory
		{
			get { return reportDirectory; }
			set { reportDirectory = value; }
		}

		public WordController2.WordController2 WordController
		{
			get { return wordController; }
			set { wordController = value; }
		}

		public void Add(SuperReport sr)
		{
			if (Contains(sr))
			{
				throw new IdAlreadyExistsException("Report " + sr.WordDocumentFilename + " is already in local reports");
			}
			Add(sr, sr);
			OnRowInserted(new ViewEventArgs(sr));
		}

		public void Remove(SuperReport sr)
		{
			if (!Contains(sr))
			{
				throw new IdDoesNotExistException("Report " + sr.WordDocumentFilename + " is not in local reports");
			}
			base.Remove(sr);
			OnRowDeleted(new ViewEventArgs(sr));
		}

		/// <summary>
		/// Returns an unstarted handler that reads every report document in ReportDirectory.
		/// </summary>
		public AsynchRequestHandlerLoad Load()
		{
			AsynchRequestHandlerLoad handler = new AsynchRequestHandlerLoad();
			handler.LocalReports = this;
			return handler;
		}

		/// <summary>
		/// Opens the report's document in Word and shows it. A missing document throws
		/// FileNotFoundException here, before Word would wrap it.
		/// </summary>
		public void OpenDocument(SuperReport sr)
		{
			if (!File.Exists(sr.WordDocumentFilename))
			{
				throw new FileNotFoundException("Report document was not found: " + sr.WordDocumentFilename, sr.WordDocumentFilename);
			}
			wordController.openDocument(sr.WordDocumentFilename);
			wordController.setDocumentWindowState(sr.WordDocumentFilename, WordWindowState.WordWindowStateVisible);
		}

		/// <summary>
		/// Saves and closes the document if Word has it open; does nothing otherwise.
		/// </summary>
		public void SaveAndClose(SuperReport sr)
		{
			if (wordController.documentOpen(sr.WordDocumentFilename))
			{
				wordController.saveDocument(sr.WordDocumentFilename, true);
			}
		}

		/// <summary>
		/// Closes the document and marks the report ready, with a fresh failure count.
		/// </summary>
		public void FlagForSubmit(SuperReport sr)
		{
			SaveAndClose(sr);
			sr.submissionFailureCount = 0;
			sr.SubmissionState = SuperReport.SubmissionStates.ReadyForSubmit;
		}

		/// <summary>
		/// Deletes the report's document and drops the report from this list and from the voices
		/// in voiceView that hold it. A document held open elsewhere throws LoggedException and
		/// leaves everything in place.
		/// </summary>
		public void Delete(SuperReport sr, VoiceView voiceView)
		{
			string filename = sr.WordDocumentFilename;
			if (File.Exists(filename))
			{
				if (wordController.documentOpen(filename))
				{
					wordController.closeDocument(filename);
				}
				if (FileUtil.IsLocked(filename))
				{
					throw new LoggedException("Document is locked " + filename);
				}
				File.Delete(filename);
			}
			Remove(sr);

			foreach (SuperVoice sv in voiceView)
			{
				if (sv.LocalSuperReports.Contains(sr))
				{
					sv.LocalSuperReports.Remove(sr);
					sv.OnChanged(EventArgs.Empty);
				}
			}
		}

		/// <summary>
		/// Closes, with their changes saved, the documents that Word still has open.
		/// </summary>
		public void Destroy()
		{
			if (wordController == null)
			{
				return;
			}
			foreach (SuperReport sr in this)
			{
				if (File.Exists(sr.WordDocumentFilename) && wordController.documentOpen(sr.WordDocumentFilename))
				{
					wordController.closeDocument(sr.WordDocumentFilename);
				}
			}
		}
	}
}
