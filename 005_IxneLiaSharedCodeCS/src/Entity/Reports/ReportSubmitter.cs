/*
 * Uploads locally saved report documents on a background loop and then removes them from the PC.
 * Start needs LocalReports and VoiceView set beforehand, and it creates the TransWrapper used for
 * uploads. Each DoLoop pass takes a snapshot of ready reports from GetReadyList, re-checks each
 * one, compresses its file with ZipUtil and sends it as complete or incomplete. On success the
 * file is deleted and the report is dropped from LocalReports and from any voice's
 * LocalSuperReports; on failure the report's failure count rises. SubmissionMessage is updated at
 * each stage so progress can be shown while the pass runs.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using System.IO;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
    /// <summary>
    /// Runs on a looping thread: each pass uploads every ready report's local document after
    /// checking that the file is unlocked and within the size limit, then deletes it, and counts
    /// failures per report.
    /// </summary>
    public class ReportSubmitter : LoopingThread
    {
        /// <summary>
        /// Checked against the uncompressed file on disk; 179200 / 1024 = 175, the KB figure that
        /// appears in the size error message.
        /// </summary>
        public const int MaxSubmitSizeBytes = 179200;

        /// <summary>
        /// Number of failed attempts after which a report stops being retried.
        /// </summary>
        public const int MaxSubmissionRetries = 5;

        /// <summary>
        /// Created anew on every Start call, so it is null until Start has run.
        /// </summary>
        private TransWrapper transWrapper;

        /// <summary>
        /// Start refuses to run while this is null, but RemoveReportFromVoiceLocalReports tolerates
        /// null and then skips the voice update.
        /// </summary>
        internal VoiceView voiceView = null;
        public VoiceView VoiceView
        {
            get { return voiceView; }
            set { voiceView = value; }
        }

        /// <summary>
        /// Has no public setter, so it must be assigned through this internal field before Start,
        /// which throws while it is null.
        /// </summary>
        internal LocalReports localReports;
        public TransWrapper TransWrapper
        {
            get { return transWrapper; }
        }

        public LocalReports LocalReports
        {
            get { return localReports; }
        }

        public override void Start()
        {
            // The wrapper is created before the null checks, so a Start call that throws still
            // replaces it.
            transWrapper = new TransWrapper();

            if (localReports == null)
            {
                throw new LoggedException("ReportSubmitter.LocalReports property cannot be null");
            }

            if (VoiceView == null)
            {
                throw new LoggedException("ReportSubmitter.VoiceView property cannot be null");
            }

            this.Name = "Report Submitter";
            base.Start();
        }

        /// <summary>
        /// Returns a separate list, so DoLoop can remove submitted reports from lr while it
        /// iterates this copy rather than lr itself.
        /// </summary>
        public ArrayList GetReadyList(LocalReports lr)
        {
            Managers.ReportManager.LogDetailed("Local reports has " + lr.Count + " reports");
            ArrayList readyList = new ArrayList();
            foreach (SuperReport report in lr)
            {
                if (report.SubmissionState == SuperReport.SubmissionStates.ReadyForSubmit)
                {
                    Managers.ReportManager.LogDetailed("Report added to ready queue: " + report.WordDocumentFilename + " - " + report.SubmissionState.ToString());
                    readyList.Add(report);
                }
                else
                {
                    Managers.ReportManager.LogDetailed("Report not ready to be submitted: " + report.WordDocumentFilename + " - " + report.SubmissionState.ToString());
                }
            }

            Managers.ReportManager.LogDetailed("Submitter has identified " + readyList.Count + " from localreports to try to submit");
            return readyList;
        }

        /// <summary>
        /// Removes sr from the LocalSuperReports of each voice that holds it, and raises OnChanged
        /// only on those voices.
        /// </summary>
        internal void RemoveReportFromVoiceLocalReports(SuperReport sr)
        {
            if (voiceView == null)
            {
                return;
            }

            foreach (SuperVoice sv in voiceView)
            {
                if (sv.LocalSuperReports.Contains(sr))
                {
                    sv.LocalSuperReports.Remove(sr);
                    sv.OnChanged(EventArgs.Empty);
                }
            }
        }

        // this method is now called on the thread!
        public override bool DoLoop()
        {
            ArrayList readyList = null;
            try
            {
                readyList = GetReadyList(this.LocalReports);
            }
            catch (Exception exc)
            {
                Log.logEvent("Error building list of reports that are ready to submit: " + exc.ToString());
                // Nothing is submitted on this pass, and false is returned instead of the usual
                // true.
                return false;
            }

            foreach (SuperReport sr in readyList)
            {
                try
                {
                    // Re-checked because the snapshot was built earlier and the state may have
                    // changed since.
                    if (sr.SubmissionState == SuperReport.SubmissionStates.ReadyForSubmit)
                    {
                        Log.logEvent("Submitting document: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                        sr.SubmissionMessage = "Submitting";

                        //make sure file size is okay
                        if (FileUtil.IsLocked(sr.WordDocumentFilename))
                        {
                            throw new Exception("Document is locked " + sr.WordDocumentFilename);
                        }

                        // A file of exactly 179200 bytes passes; one of 179201 bytes throws and is
                        // counted as a failed attempt in the catch below.
                        if (FileUtil.GetFileSize(sr.WordDocumentFilename) > MaxSubmitSizeBytes)
                        {
                            throw new Exception("Document is larger than maximum size of " + MaxSubmitSizeBytes / 1024 + " KB");
                        }

                        // get a copy of the submission status
                        bool complete = (sr.SubmissionStatus == SuperReport.SubmissionStatuses.Complete);

                        sr.ReportEx.origWordDocFileName = Path.GetFileName(sr.WordDocumentFilename);
                        // The whole file is read into memory and compressed before the upload
                        // call.
                        byte[] document = ZipUtil.compress(FileUtil.ReadFile(sr.WordDocumentFilename));
                        // The upload kind follows SubmissionStatus, read into complete above, not
                        // SubmissionState.
                        if (complete)
                        {
                            transWrapper.submitReportComplete(sr.ReportEx, document);
                        }
                        else
                        {
                            transWrapper.submitReportInComplete(sr.ReportEx, document);
                        }

                        // remove files
                        sr.SubmissionMessage = "Removing from PC";
                        // Deletion runs only after the upload call returns without throwing; an
                        // exception here is handled by the same catch as an upload failure.
                        File.Delete(sr.WordDocumentFilename);

                        RemoveReportFromVoiceLocalReports(sr);
                        // Once removed, the report no longer appears in GetReadyList on later
                        // passes.
                        this.LocalReports.Remove(sr);

                        Log.logEvent("Submission complete: " + sr.WordDocumentFilename + " - " + sr.SubmissionState.ToString());
                        sr.SubmissionMessage = "Submission complete";
                    }
                    else
                    {
                        Managers.ReportManager.LogDetailed("Report identified as ReadyForSubmit but not really ReadyForSubmit: " + sr.WordDocumentFilename);
                    }
                }
                catch (Exception exc)
                {
                    // Any exception from the lock or size checks, the upload or the cleanup lands
                    // here. Example: failures 1 to 4 leave the state ReadyForSubmit, so later
                    // passes retry. Because the check is >=, the fifth failure sets
                    // FailedToSubmit, which GetReadyList then skips.
                    sr.submissionFailureCount++;
                    Log.logEvent("Attempt " + sr.SubmissionFailureCount + ":  Error submitting report " + sr.WordDocumentFilename + " - " + exc.ToString());

                    if (sr.SubmissionFailureCount >= MaxSubmissionRetries)
                    {
                        sr.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;
                    }

                    // Only the message goes to SubmissionMessage; the full exception text is
                    // logged above.
                    sr.SubmissionMessage = "Error: " + exc.Message;
                }
            }

            return true;
        }
    }
}
