/*
 * Creates a working Word document for a report and submits finished reports back through the web
 * service, each step packaged as an AsynchRequestHandler whose DoCall does the work. The create
 * handler opens the document from exactly one source, may prepare a QA scorecard and a speech
 * voice file, fills bookmarks and custom properties, saves, then links the report to its voice and
 * to the local report list. Two handlers search for reports and wrap each result as a SuperReport
 * linked to the user's relationships. The submit handlers send each local document, optionally
 * with its scorecard, then delete the local files and unlink the report. Every submit loop stops
 * at the first failure by rethrowing it.
 */
using System;
using System.Collections;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.WordController2;
using IxneLia.WordController2.Enumerations;
using System.IO;
using System.Windows.Forms;



namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Carries one progress text from the create handler to subscribers of its Update event; the
	/// text is fixed at construction and read through Description.
	/// </summary>
	public class CreateLocalReportEventArgs : EventArgs
	{
		internal string description = "";

		public CreateLocalReportEventArgs(string description)
		{
			this.description = description;
		}
		public string Description
		{
			get
			{
				return description;
			}
		}
	}

    
    /// <summary>
    /// Builds a local Word report from a file, a template or unsaved bytes held by SuperReport, and
    /// reports each stage through Update. Callers must set SuperReport, wordController and
    /// LocalReports before DoCall, plus SuperTransAccount when a template is used or the scoring
    /// check runs.
    /// </summary>
    public class AsynchRequestHandlerCreateLocalReport : AsynchRequestHandler
	{
		public delegate void UpdateEventHandler(object sender, CreateLocalReportEventArgs e);
		public event UpdateEventHandler Update = null;
		/// <summary>
		/// Raises Update with this handler as sender; when nobody has subscribed, the progress text
		/// is simply dropped.
		/// </summary>
		protected virtual void OnUpdate(CreateLocalReportEventArgs e)
		{
			if (Update != null) Update(this, e);
		}

		public object Result = null;
		public string DocumentFilename = null;
		public string TemplateFilename = null;
        public Entity.Reports.LocalReports LocalReports = null;
		public WordController2.WordController2 wordController = null;
		public SuperReport SuperReport = null;
		public SuperVoice SuperVoice = null;
		/// <summary>
		/// When true, the document is left open, visible and positioned at its start; when false,
		/// it is closed after saving.
		/// </summary>
		public bool ReviewChanges = false;
		/// <summary>
		/// Enables the bookmark-filling stage, which takes its values from SuperReport.ReportEx.
		/// </summary>
		public bool ReplaceBookmarks = false;
        public SuperTransAccount SuperTransAccount = null;
        /// <summary>
        /// Compared against "QAINBOX" to force a fresh scorecard download even if a local .score
        /// file already exists.
        /// </summary>
        public string Caller = null;        

		public override void DoCall()
		{
			// Counts the report sources that are set, so that exactly one is used. With both
			// DocumentFilename and TemplateFilename set the count is 2 and the call throws.
			// SuperReport must be non-null here because its unsaved bytes are read.
			int connectionsToStart = 0;
			int dvfMissingStatus = 3;
			int dvfOkStatus = 2;
			if (DocumentFilename != null) connectionsToStart++;
			if (TemplateFilename != null) connectionsToStart++;
			if (SuperReport.WordDocumentUnsavedBytes != null) connectionsToStart++;
			if (connectionsToStart != 1)
			{
				throw new LoggedException("One and only one of the following is allowed:  documentFilename, templateFilename, or SR.WordDocumentUnsavedBytes");
			}
			if (DocumentFilename != null)
			{
				OnUpdate(new CreateLocalReportEventArgs("Opening Word document"));
				wordController.openDocument(DocumentFilename);
				SuperReport.wordDocumentFilename = DocumentFilename;
			}
			else if (TemplateFilename != null)
			{
				OnUpdate(new CreateLocalReportEventArgs("Opening Word document from template"));
                // A new temporary ".doc" name is created in the local report directory, and the
                // template-based document is saved under that name rather than over the template.
                SuperReport.wordDocumentFilename = FileUtil.GenerateTempFilename(LocalReports.ReportDirectory, null, "doc");
				wordController.newDocument(TemplateFilename, SuperReport.WordDocumentFilename);
                // Remembers the template so the trans account can offer it again next time.
                SuperTransAccount.Templates.lastUsedTemplateFilename = TemplateFilename;
                
            }
			else if (SuperReport.WordDocumentUnsavedBytes != null)
			{
				OnUpdate(new CreateLocalReportEventArgs("Opening Word document"));
				// The bytes are written to a new temporary name, but the document is then opened
				// by SuperReport.WordDocumentFilename, so this relies on that property pointing at
				// the written file.
				SuperReport.WriteUnsavedBytes(FileUtil.GenerateTempFilename(LocalReports.ReportDirectory, null, "doc"));
				wordController.openDocument(SuperReport.WordDocumentFilename);
			}
			else
			{
				throw new LoggedException("This should never happen, no report source");
			}
			Log.logEvent(" Word document filename is " + SuperReport.WordDocumentFilename);
            // The scorecard and report-state files are prepared only when the current user is a QA
            // reviewer for the report's trans account.
            if (Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(SuperReport.Report.transAccount))
            {
                // Scoring must be enabled on the account, the report must be in the reviewing
                // status, and scorecardStatus must still be 0.
                if (this.SuperTransAccount.TransAccount.isScoringEnabled == 1 && SuperReport.ReportEx.status == SuperReport.ReportStatusReviewing && SuperReport.ReportEx.scorecardStatus == 0) 
                {
                    
                    // Strips the extension to get the key for the side files. For "abc.doc" the
                    // extension ".doc" is removed, leaving "abc", and the scorecard path becomes
                    // the common app data folder plus "IxneLia\LocalReports\abc".
                    string baseFileName = Path.GetFileName(SuperReport.wordDocumentFilename);
                    
                    string extension = null;

                    string scorecardFileName = null;
                    string scorecardFolder = null;
                    
                    if (string.IsNullOrEmpty(baseFileName) == false)
                        extension = Path.GetExtension(baseFileName);

                    if (string.IsNullOrEmpty(extension) == false)
                        baseFileName = baseFileName.Replace(extension, "");
                    
                    // The .score file lives under the common application data folder in
                    // IxneLia\LocalReports, not beside the document, so the submit handlers rebuild
                    // this same path from the document name to find and delete it.
                    scorecardFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + baseFileName);
                    
                // The folder is created when missing so the later .score and report saves have
                // somewhere to write.
                scorecardFolder =    Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\");

                if (!FileUtil.FolderExists(scorecardFolder))
                {

                    System.IO.Directory.CreateDirectory(scorecardFolder);
                       
                }
                    // Without the QAINBOX caller, an existing local .score file is kept, so work
                    // on a scorecard that was started earlier survives reopening the report.
                    if (Caller == "QAINBOX" || !System.IO.File.Exists(scorecardFileName + ".score"))
                    {
                        // An intercept report gets its intercept scorecard, any other its request
                        // scorecard; a reject report's reject scorecard then replaces the latter.
                        if (SuperReport.ReportEx.QATypeIndicator == 2)
                        {
                        Log.logEvent(" Calling Intercept Scorecard ...");
                       // The report's global trans id is converted to an int for the web service
                       // call; a non-numeric value makes Convert throw and aborts the whole
                       // create.
                       SuperReport.SuperScoreCard = new Entity.Score.SuperScoreCard(transWrapper.getReportInterceptScorecard(Convert.ToInt32(SuperReport.ReportEx.globalTelsarixTransId)));
                        Log.logEvent(" Calling Intercept Scorecard Done!!!");
                        }
                        else
                        {
                    Log.logEvent(" Calling Request Scorecard ...");

                    SuperReport.SuperScoreCard = new Entity.Score.SuperScoreCard(transWrapper.getReportRequestScorecard(Convert.ToInt32(SuperReport.ReportEx.globalTelsarixTransId)));
                    Log.logEvent(" Calling Request Scorecard Done!!!");
                        }

                    if (SuperReport.ReportEx.QATypeIndicator == 3)
                    {
                        SuperReport.SuperScoreCard = new Entity.Score.SuperScoreCard(transWrapper.getReportRejectScorecard(Convert.ToInt32(SuperReport.ReportEx.globalTelsarixTransId)));
                    }

                    // Marks when scoring began, in local time with month/day/year and a 12-hour
                    // clock, and records the current QA reviewer's id as the editor.
                    SuperReport.SuperScoreCard.ScoreCard.currentScoringStartDate = DateTime.Now.ToString("MM/dd/yyyy h:mm:ss tt");
                    SuperReport.SuperScoreCard.ScoreCard.QAEditor = SuperReport.ReportEx.currentQAReviewer.id;
                    SuperReport.SuperScoreCard.ScoreCard.validRequest = 1;
                    // The scorecard is saved under the extension-less base name, the same key the
                    // submit handlers derive from the document name.
                    Entity.Score.SuperScoreCard.Save(SuperReport.superScoreCard, baseFileName);
                    Log.logEvent(" Saving Scorecard Done!!!");
                    }

                    // The report state is saved under the same base name whenever the scoring
                    // conditions hold, even if the scorecard was not refetched.
                    Entity.Reports.SuperReport.Save(SuperReport, baseFileName);
                }

                // Speech-recognition reports that already existed get their voice file downloaded
                // next to the document.
                if (!SuperReport.isNewReport && SuperReport.ReportEx.srFlag == 1)
                {
                    if (SuperReport.ReportEx.voice != null && !string.IsNullOrEmpty(SuperReport.ReportEx.voice.voiceId))
                    {

                        VoiceHelperSpeach voiceHelperSpeach = new VoiceHelperSpeach();
                        // Derives the voice file name from the document name. For "C:\R\abc.doc"
                        // the dots become underscores, giving "C:\R\abc_doc.dra", or
                        // "C:\R\abc_doc.d7z" when the stored voice filename is compressed.
                        string tempDocFile = System.IO.Path.Combine(Path.GetDirectoryName(SuperReport.WordDocumentFilename), Path.GetFileName(SuperReport.WordDocumentFilename).Replace(".", "_") + ".dra");

                        if (SuperReport.ReportEx.voice.filename.Contains(".d7z"))
                        {
                            tempDocFile = Path.ChangeExtension(tempDocFile,".d7z");
                        }

                        


                        VoiceFiles voiceFiles = new VoiceFiles();
                        Voice voice = new Voice(); 
                        voice.voiceId = SuperReport.ReportEx.voice.voiceId;

                        // The file is fetched only when the voice's status equals
                        // dvfMissingStatus; with any other status nothing is downloaded.
                        if (SuperReport.ReportEx.voice.voiceFileStatus == dvfMissingStatus)
                        {
                            Log.logEvent(" Calling GetVoicefile for Voice :" + voice.voiceId);
                        voiceFiles.TransWrapper = new IxneLia.SharedCodeCS.WebService.TransWrapper();
                        VoiceFile voiceFile = voiceFiles.TransWrapper.GetVoiceFile(voice);
                        Log.logEvent(" Calling GetVoicefile Done!!!");
                        

                        
                        byte[] voiceFileStream = voiceFile.file;

                        Log.logEvent(" writng  compresed speech voicefile: " + tempDocFile);
                        //Write the new report speach voicefile
                        FileUtil.WriteFile(ref tempDocFile, ref voiceFileStream);

                        // A compressed download is unpacked to the matching ".dra" name, and the
                        // ".d7z" copy is then deleted. The stream is closed by the using block
                        // before the delete runs.
                        if (SuperReport.ReportEx.voice.filename.Contains(".d7z"))
                        {

                            FileInfo finfo = new System.IO.FileInfo(tempDocFile);
                            using (FileStream fileStream = finfo.OpenRead()) 
                            {
                                string tmpDecompressedFileName = Path.ChangeExtension(tempDocFile, ".dra");
                                Log.logEvent(" Decompressing speech voicefile: " + tmpDecompressedFileName);
                               CompressionUtil.Decompress7Z(fileStream, tmpDecompressedFileName);

                               Log.logEvent(" Decompressed speech voicefile: " + tmpDecompressedFileName);
                            }
                            File.Delete(tempDocFile);
                        }

                        Log.logEvent(" writng  speech voicefile: " + tempDocFile + " Done !!!");
                    }

                    }
                }
            }


			OnUpdate(new CreateLocalReportEventArgs("Minimizing Word"));
			// Word is minimized before the bookmark and property writes.
			wordController.setDocumentWindowState(SuperReport.WordDocumentFilename, WordWindowState.WordWindowStateMinimized);
		
			if (ReplaceBookmarks)
			{
				OnUpdate(new CreateLocalReportEventArgs("Getting list of bookmarks to fill from Word document"));
				// Takes the document's bookmark names from Word, lets the catalog fill in values
				// from the report, and drops entries left null so that only filled bookmarks are
				// written back.
				Hashtable bookmarkCatalogRaw = wordController.getDocumentBookmarks(SuperReport.WordDocumentFilename);
				BookmarkCatalog bookmarkCatalog = new BookmarkCatalog();
				bookmarkCatalog.Report = SuperReport.ReportEx;
				bookmarkCatalog.PopulateBookmarks(bookmarkCatalogRaw);
                bookmarkCatalogRaw = bookmarkCatalog.RemoveNullBookmarks(bookmarkCatalogRaw);
				OnUpdate(new CreateLocalReportEventArgs("Filling bookmarks in Word document"));
				wordController.setDocumentBookmarks(SuperReport.WordDocumentFilename, bookmarkCatalogRaw);
				// Compares the filled bookmarks with the document's existing custom properties,
				// and stores only the newly produced catalog entries, so nothing is written when
				// the count is 0.
				Hashtable wordCustomProperties = wordController.getCustomProperties(SuperReport.WordDocumentFilename);
				Hashtable newBookmarkCatalog = bookmarkCatalog.GetNewCustomPropertyBookmarkCatalog(bookmarkCatalogRaw, wordCustomProperties);
				if (newBookmarkCatalog.Count > 0)
				{
					OnUpdate(new CreateLocalReportEventArgs("Saving bookmark catalog"));
					wordController.setCustomProperties(SuperReport.WordDocumentFilename, newBookmarkCatalog);
				}
			}
            
            OnUpdate(new CreateLocalReportEventArgs("Saving report information to Word document"));
			// The report's own custom properties are always written and the document is saved,
			// whether or not bookmarks were replaced.
			Hashtable rprops = SuperReport.GetCustomProperties();
            wordController.setCustomProperties(SuperReport.WordDocumentFilename, rprops);
            
            
                wordController.saveDocument(SuperReport.WordDocumentFilename, false);


            


			OnUpdate(new CreateLocalReportEventArgs("Linking Voice to Report"));
			// The Contains checks keep a report that is opened again from being added twice to the
			// voice or to the local report list.
			if (SuperVoice != null && !SuperVoice.LocalSuperReports.Contains(SuperReport))
			{
				SuperVoice.AddLocalReport(SuperReport);
			}
            // From here on the report counts as new, so the srFlag check below depends only on
            // srFlag.
            SuperReport.isNewReport = true;
			OnUpdate(new CreateLocalReportEventArgs("Adding report to Unsubmitted reports"));
			if (!LocalReports.Contains(SuperReport))
			{
				LocalReports.Add(SuperReport);
			}
			if (ReviewChanges)
			{
               
                // Speech reports are closed and reopened before the user sees them, per the
                // comment below.
                if (this.SuperReport.isNewReport && SuperReport.ReportEx.srFlag == 1 )
                {
                    //Close the Document and open the document again to avoid opening of non speach version in the Word
                    wordController.closeDocument(SuperReport.WordDocumentFilename);
                    wordController.openDocument(SuperReport.WordDocumentFilename);
                    
                }

				OnUpdate(new CreateLocalReportEventArgs("Activating document_start bookmark"));
				// Runs the Word macro named "setDocumentStart" before showing the window.
				wordController.callApplicationMacro("setDocumentStart");
				OnUpdate(new CreateLocalReportEventArgs("Normalizing Word window"));
				wordController.setDocumentWindowState(SuperReport.WordDocumentFilename, WordWindowState.WordWindowStateVisible);
			}
			else
			{
				wordController.closeDocument(SuperReport.WordDocumentFilename);
			}

            // The notice is shown only when the voice's file status equals dvfOkStatus; a null
            // voice skips it.
            if (SuperReport.ReportEx.voice != null && SuperReport.ReportEx.voice.voiceFileStatus == dvfOkStatus)
            {
                MessageBox.Show("The report was successfully downloaded to the Unsubmitted Reports folder.\nHowever, the corresponding Dragon voice (.DRA) file is not available for download at this time.","DRA File Not Available", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }

		}
	}

	/// <summary>
	/// Searches reports on the server with the given criteria and returns them as SuperReports
	/// linked to the user's relationships.
	/// </summary>
	public class AsynchRequestHandlerSearchReports : AsynchRequestHandler
	{
		public ReportSearchCriteria reportSearchCriteria = null;
		public ArrayList Result = null;
        public Entity.TransAccounts.SuperUserRelationships UserRelationships = null;
        public int UserId = 0;
        public ReportManager ReportManager = null;

		public override void DoCall()
		{
			// The criteria object is modified in place, so the caller's maxRecords is replaced by
			// 300.
			reportSearchCriteria.maxRecords = 300;
             ArrayList reports = new ArrayList();
            // Each ReportEx returned by the server is wrapped in a SuperReport before linking.
            // Result is assigned only at the end, so it stays null if any step throws.
            ArrayList reportsResult = transWrapper.SearchReportsEx(reportSearchCriteria);
            foreach (ReportEx reporttmp in reportsResult)
            {
               SuperReport sr = new SuperReport(reporttmp);
               reports.Add(sr);                 
            }
            ReportManager.LinkReportsToRelationships(reports, UserRelationships, UserId);
            Result = reports;
		}
        }
	/// <summary>
	/// Fetches every report for one voice id, with any status, and wraps each as a SuperReport.
	/// </summary>
	public class AsynchRequestHandlerGetReportsByVoiceId : AsynchRequestHandler
	{
		public string voiceId = null;
		public ArrayList Result = null;
        public Entity.TransAccounts.SuperUserRelationships UserRelationships = null;
        public int UserId = 0;
        public ReportManager ReportManager = null;

		public override void DoCall()
		{
            
			ArrayList reports = new ArrayList();
            ArrayList reportsResult = transWrapper.getReportsExVoiceIdWithAllStatus(voiceId);
            // A null server result gives an empty list rather than null, and relationships are
            // linked only when there is at least one report.
            if (reportsResult != null)
            {
                foreach (ReportEx reporttmp in reportsResult)
                {
                    reports.Add(new SuperReport(reporttmp));
                }

                if (reports.Count > 0)
                {
                   
                    ReportManager.LinkReportsToRelationships(reports, UserRelationships, UserId);
                }
            }
                
                Result = reports;
		}
    }

    /// <summary>
    /// Submits each local report as complete or incomplete according to its SubmissionStatus, then
    /// removes it from disk, from its voices and from the local report list.
    /// </summary>
    public class AsynchRequestHandlerSubmitReportsSync : AsynchRequestHandler
    {
        /// <summary>
        /// 1024 * 175 = 179200 bytes, shown to the user as 175 KB.
        /// </summary>
        public const int MaxSubmitSizeBytes = 1024*175;
        public const int MaxSubmissionRetries = 5;

        internal VoiceView voiceView = null;
        public VoiceView VoiceView
        {
            set 
            {
                voiceView = value;
            }
            get 
            {
                return voiceView;
            }
        }

        /// <summary>
        /// Removes the report from every voice in the view that holds it, and raises OnChanged on
        /// each of those voices so listeners refresh. Does nothing when no view was set.
        /// </summary>
        internal void RemoveReportFromVoiceLocalReports(SuperReport sr)
        {
            if (this.voiceView == null)
                return;

            foreach (SuperVoice v in voiceView)
            {
                if (v.LocalSuperReports.Contains(sr))
                {
                    v.LocalSuperReports.Remove(sr);
                    v.OnChanged(EventArgs.Empty);
                }
            }
        }

        public ArrayList superReportsToSubmit = null;
        public int Result = 0;
        public ReportManager ReportManager = null;

        public override void DoCall()
        {
           
           
                // Reports are processed in list order, and the first failure is rethrown. Reports
                // before it are already submitted and removed, and those after it are not
                // attempted.
                foreach (SuperReport sr in superReportsToSubmit)
                {
                    try
                    {
                        Log.logEvent("Submitting document Async: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                        sr.SubmissionMessage = "Submitting";
                        // A document still locked, for example by Word, is refused before any
                        // upload.
                        if (FileUtil.IsLocked(sr.WordDocumentFilename))
                        {
                            throw new Exception("Document is locked " + sr.WordDocumentFilename);
                        }

                        if (FileUtil.GetFileSize(sr.WordDocumentFilename) >  MaxSubmitSizeBytes)
                        {
                            throw new Exception("Document is larger than maximum size of " + (MaxSubmitSizeBytes /1024) + " KB");
                        }
                        // The server receives the document's bare file name along with the report.
                        sr.ReportEx.origWordDocFileName = Path.GetFileName(sr.WordDocumentFilename);

                        bool IsComplete = sr.SubmissionStatus == SuperReport.SubmissionStatuses.Complete;


                        if (IsComplete)
                        {

                            // The document bytes are compressed before sending.
                            TransWrapper.submitReportComplete(sr.ReportEx, ZipUtil.compress(FileUtil.ReadFile(sr.WordDocumentFilename)));

                        }
                        else
                        {
                          
                            TransWrapper.submitReportInComplete(sr.ReportEx, ZipUtil.compress(FileUtil.ReadFile(sr.WordDocumentFilename)));

                        }

                        sr.SubmissionMessage = "Removing from PC";
                        // Local clean-up runs only after the submit call returns, so a failed
                        // upload leaves the file and list entries in place.
                        File.Delete(sr.WordDocumentFilename);
                        this.RemoveReportFromVoiceLocalReports(sr); 
                        ReportManager.LocalReports.Remove(sr);
                        // For speech reports, the voice file named after the document is deleted
                        // as well, if present.
                        if (sr.ReportEx.srFlag == 1)
                        {
                            VoiceHelperSpeach voiceHelperSpeach = new VoiceHelperSpeach();
                            //Remove fileref
                            if (File.Exists(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr)))
                                File.Delete(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr));
                        }
                        Log.logEvent("Submission complete: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                        sr.SubmissionMessage = "Submission complete";
                        
                    }
                    catch (Exception ex)
                    {
                        // Counts failures across calls. With MaxSubmissionRetries of 5, the first
                        // four failures leave the state unchanged, and once the count reaches 5
                        // the report is marked FailedToSubmit.
                        sr.submissionFailureCount++;
                        Log.logEvent("Attempt " + sr.SubmissionFailureCount + ":  Error submitting report " + sr.WordDocumentFilename + " - " + ex.ToString());
                        if (!(sr.SubmissionFailureCount < MaxSubmissionRetries))
                        {
                            sr.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;
                        }
                        sr.SubmissionMessage = "Error: " + ex.Message;
                        MessageBox.Show("Report might be submitted. Please do a search and continue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        throw ex;
                    }
                    
                }
            
        }
    }


    /// <summary>
    /// Submits each report as complete together with its locally saved scorecard, which must be
    /// finished, then deletes the document and its side files.
    /// </summary>
    public class AsynchRequestHandlerSubmitReportsWithScoreCardSync : AsynchRequestHandler
    {
        public const int MaxSubmitSizeBytes =  1024 * 175; 
        public const int MaxSubmissionRetries = 5;

        internal VoiceView voiceView = null;
        public VoiceView VoiceView
        {
            set
            {
                voiceView = value;
            }
            get
            {
                return voiceView;
            }
        }

        internal void RemoveReportFromVoiceLocalReports(SuperReport sr)
        {
            if (this.voiceView == null)
                return;

            foreach (SuperVoice v in voiceView)
            {
                if (v.LocalSuperReports.Contains(sr))
                {
                    v.LocalSuperReports.Remove(sr);
                    v.OnChanged(EventArgs.Empty);
                }
            }
        }

        public ArrayList superReportsToSubmit = null;
        public int Result = 0;
        public ReportManager ReportManager = null;

        public override void DoCall()
        {

            foreach (SuperReport sr in superReportsToSubmit)
            {
                try
                {
                    Log.logEvent("Submitting document Async: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                    sr.SubmissionMessage = "Submitting";
                    if (FileUtil.IsLocked(sr.WordDocumentFilename))
                    {
                        throw new Exception("Document is locked " + sr.WordDocumentFilename);
                    }

                    if (FileUtil.GetFileSize(sr.WordDocumentFilename) >  MaxSubmitSizeBytes )
                    {
                        throw new Exception("Document is larger than maximum size of " + (MaxSubmitSizeBytes /1024) + " KB");
                    }
                    sr.ReportEx.origWordDocFileName = Path.GetFileName(sr.WordDocumentFilename);
                    //Check for score card file existence

                    string filename = sr.WordDocumentFilename.Remove(sr.WordDocumentFilename.LastIndexOf("."));
                    // The scorecard is loaded by the document's full path without its last
                    // extension, for example "C:\R\abc.doc" gives "C:\R\abc". A name with no dot
                    // makes Remove throw, which is handled as an ordinary submit failure.
                    IxneLia.SharedCodeCS.Entity.Score.SuperScoreCard scorecard = IxneLia.SharedCodeCS.Entity.Score.SuperScoreCard.Load(filename);

                    // A missing scorecard, or one whose IsDirty is not 2, stops submission with a
                    // ScoreCardException before anything is sent.
                    if (scorecard == null)
                    {
                        sr.SubmissionMessage = "Error: Score Card is incomplete";

                        throw new ScoreCardException("Score Card is incomplete. Please complete Score Card before you submit.");
                    }
                    
                    if (scorecard.IsDirty != 2)
                    {
                        sr.SubmissionMessage = "Error: Score Card is incomplete";
                        throw new ScoreCardException("Score Card is incomplete. Please complete Score Card before you submit.");
                    }

                    TransWrapper.submitReportCompleteWithScorecard(sr.ReportEx, ZipUtil.compress(FileUtil.ReadFile(sr.WordDocumentFilename)), scorecard.ScoreCard);

                   

                    sr.SubmissionMessage = "Removing from PC";
                    File.Delete(sr.WordDocumentFilename);

                    //Remove score card file also

                    string filename2 = sr.ReportEx.origWordDocFileName.Remove(sr.ReportEx.origWordDocFileName.LastIndexOf("."));

                    filename2 = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + filename2);

                    if (File.Exists(filename2 + ".score"))
                    {
                        File.Delete(filename2 + ".score");
                    }

                    if (File.Exists(filename2 + ".report"))
                    {
                        File.Delete(filename2 + ".report");
                    }



                    this.RemoveReportFromVoiceLocalReports(sr); 
                    ReportManager.LocalReports.Remove(sr);
                    if (sr.ReportEx.srFlag == 1)
                    {
                        VoiceHelperSpeach voiceHelperSpeach = new VoiceHelperSpeach();
                        //Remove fileref
                        if (File.Exists(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr)))
                            File.Delete(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr));
                    }
                    Log.logEvent("Submission complete: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                    sr.SubmissionMessage = "Submission complete";
                }
                catch (ScoreCardException ex)
                {
                    throw ex;
                }
                catch (Exception ex)
                {
                    sr.submissionFailureCount++;
                    Log.logEvent("Attempt " + sr.SubmissionFailureCount + ":  Error submitting report " + sr.WordDocumentFilename + " - " + ex.ToString());
                    if (!(sr.SubmissionFailureCount < MaxSubmissionRetries))
                    {
                        sr.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;
                    }
                    sr.SubmissionMessage = "Error: " + ex.Message;
                    MessageBox.Show("Report might be submitted. Please do a search and continue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    throw ex;
                }

            }

        }
    }


    /// <summary>
    /// Same flow as the complete-with-scorecard handler, except that each report is marked
    /// Incomplete and sent through the incomplete-with-scorecard call.
    /// </summary>
    public class AsynchRequestHandlerSubmitReportsAsIncompleteWithScoreCardSync : AsynchRequestHandler
    {
        public const int MaxSubmitSizeBytes = 1024 * 175; 
        public const int MaxSubmissionRetries = 5;

        internal VoiceView voiceView = null;
        public VoiceView VoiceView
        {
            set
            {
                voiceView = value;
            }
            get
            {
                return voiceView;
            }
        }

        internal void RemoveReportFromVoiceLocalReports(SuperReport sr)
        {
            if (this.voiceView == null)
                return;

            foreach (SuperVoice v in voiceView)
            {
                if (v.LocalSuperReports.Contains(sr))
                {
                    v.LocalSuperReports.Remove(sr);
                    v.OnChanged(EventArgs.Empty);
                }
            }
        }

        public ArrayList superReportsToSubmit = null;
        public int Result = 0;
        public ReportManager ReportManager = null;

        public override void DoCall()
        {

            foreach (SuperReport sr in superReportsToSubmit)
            {
                try
                {
                    Log.logEvent("Submitting document Async: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                    sr.SubmissionMessage = "Submitting";
                    if (FileUtil.IsLocked(sr.WordDocumentFilename))
                    {
                        throw new Exception("Document is locked " + sr.WordDocumentFilename);
                    }
                    if (FileUtil.GetFileSize(sr.WordDocumentFilename) > MaxSubmitSizeBytes)
                    {
                        throw new Exception("Document is larger than maximum size of " + (MaxSubmitSizeBytes /1024) + " KB");
                    }
                    sr.ReportEx.origWordDocFileName = Path.GetFileName(sr.WordDocumentFilename);
                    //Check for score card file existence

                    string filename = sr.WordDocumentFilename.Remove(sr.WordDocumentFilename.LastIndexOf("."));
                    IxneLia.SharedCodeCS.Entity.Score.SuperScoreCard scorecard = IxneLia.SharedCodeCS.Entity.Score.SuperScoreCard.Load(filename);

                    if (scorecard == null)
                    {
                        sr.SubmissionMessage = "Error: Score Card is incomplete";
                        throw new ScoreCardException("Score Card is incomplete. Please complete Score Card before you submit.");
                    }

                    if (scorecard.IsDirty != 2)
                    {
                        sr.SubmissionMessage = "Error: Score Card is incomplete";
                        throw new ScoreCardException("Score Card is incomplete. Please complete Score Card before you submit.");
                    }
                    // The status is changed on the local object before the upload, so it stays
                    // Incomplete even if the call fails.
                    sr.SubmissionStatus = SuperReport.SubmissionStatuses.Incomplete;
                    TransWrapper.submitReportInCompleteWithScorecard(sr.ReportEx, ZipUtil.compress(FileUtil.ReadFile(sr.WordDocumentFilename)), scorecard.ScoreCard);
                    sr.SubmissionMessage = "Removing from PC";
                    File.Delete(sr.WordDocumentFilename);

                    //Remove score card file also

                    string filename2 = sr.ReportEx.origWordDocFileName.Remove(sr.ReportEx.origWordDocFileName.LastIndexOf("."));

                    filename2 = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + filename2);

                    // Removes the scorecard and report-state files saved under the common app data
                    // folder for this document, if they exist.
                    if (File.Exists(filename2 + ".score"))
                    {
                        File.Delete(filename2 + ".score");
                    }

                    if (File.Exists(filename2 + ".report"))
                    {
                        File.Delete(filename2 + ".report");
                    }

                    this.RemoveReportFromVoiceLocalReports(sr); 
                    ReportManager.LocalReports.Remove(sr);
                    if (sr.ReportEx.srFlag == 1)
                    {
                        VoiceHelperSpeach voiceHelperSpeach = new VoiceHelperSpeach();
                        //Remove fileref
                        if (File.Exists(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr)))
                            File.Delete(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr));
                    }
                    Log.logEvent("Submission complete: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                    sr.SubmissionMessage = "Submission complete";
                }
                catch (ScoreCardException ex)
                {
                    throw ex;
                }
                catch (Exception ex)
                {
                    sr.submissionFailureCount++;
                    Log.logEvent("Attempt " + sr.SubmissionFailureCount + ":  Error submitting report " + sr.WordDocumentFilename + " - " + ex.ToString());
                    if (!(sr.SubmissionFailureCount < MaxSubmissionRetries))
                    {
                        sr.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;
                    }
                    sr.SubmissionMessage = "Error: " + ex.Message;
                    MessageBox.Show("Report might be submitted. Please do a search and continue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    throw ex;
                }

            }

        }
    }

    /// <summary>
    /// Submits every report as complete regardless of its SubmissionStatus, without a scorecard.
    /// </summary>
    public class AsynchRequestHandlerSubmitAsCompleteSync : AsynchRequestHandler
    {
        public const int MaxSubmitSizeBytes = 1024 * 175; 
        public const int MaxSubmissionRetries = 5;

        public ArrayList superReportsToSubmit = null;
        public int Result = 0;
        public ReportManager ReportManager = null;

        public override void DoCall()
        {
           
                foreach (SuperReport sr in superReportsToSubmit)
                {
                    try
                    {
                        Log.logEvent("Submitting document Async: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                        sr.SubmissionMessage = "Submitting";
                        if (FileUtil.IsLocked(sr.WordDocumentFilename))
                        {
                            throw new Exception("Document is locked " + sr.WordDocumentFilename);
                        }
                        if (FileUtil.GetFileSize(sr.WordDocumentFilename) > MaxSubmitSizeBytes)
                        {
                            throw new Exception("Document is larger than maximum size of " + (MaxSubmitSizeBytes /1024) + " KB");
                        }

                        // Unlike the other submit handlers, this one does not set
                        // origWordDocFileName or unlink voices from a view, and its catch shows no
                        // warning box.
                        TransWrapper.submitReportComplete(sr.ReportEx, ZipUtil.compress(FileUtil.ReadFile(sr.WordDocumentFilename)));
                        sr.SubmissionMessage = "Removing from PC";
                        File.Delete(sr.WordDocumentFilename);
                        ReportManager.LocalReports.Remove(sr);
                        if (sr.ReportEx.srFlag == 1)
                        {
                            VoiceHelperSpeach voiceHelperSpeach = new VoiceHelperSpeach();
                            //Remove fileref
                            if (File.Exists(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr)))
                                File.Delete(voiceHelperSpeach.getVoiceFileNameFromReportDoumentName(sr));
                        }
                        Log.logEvent("Submission complete: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                        sr.SubmissionMessage = "Submission complete";

                    }
                    catch (Exception ex)
                    {
                        sr.submissionFailureCount++;
                        Log.logEvent("Attempt " + sr.SubmissionFailureCount + ":  Error submitting report " + sr.WordDocumentFilename + " - " + ex.ToString());
                        // After the fifth recorded failure the report is marked FailedToSubmit,
                        // and the error is then rethrown, stopping the remaining reports.
                        if (!(sr.SubmissionFailureCount < MaxSubmissionRetries))
                        {
                            sr.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;
                        }
                        sr.SubmissionMessage = "Error: " + ex.Message;
                        throw ex;
                    }

                }

        }
    }

    
}
