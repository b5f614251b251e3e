/*
 * Wraps a ReportEx transcription report together with client-side submission data (status, state,
 * failure message, and Word document bytes or filename), and exposes many boolean Can...
 * properties that decide which actions the current user may take on it. Most checks combine the
 * report's status string and its new-report flag with the process-wide Managers object:
 * Managers.Edition selects between a main rule and an ...ExternalEdition variant or a fixed
 * answer, and Managers.TransAccountManager supplies the user's role lists per trans account.
 * GetCustomProperties flattens the report into a Hashtable of named values, and CreateInstance
 * rebuilds a new-flagged SuperReport from such a table, so the two must keep their key names in
 * step. The Clone methods build deep copies through the Super... wrapper classes, and the static
 * Save and Load write and read XML files under a fixed LocalReports folder in
 * CommonApplicationData.
 */
using System;
using System.Collections;
using System.IO;
using IxneLia.SharedCodeCS.Entity.Score;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// A super class for reports.
	/// </summary>
    public class SuperReport : ICloneable, IPersistableByFile
    {

        #region ServiceEq report status
        /// <summary>
        /// Status values compared with report.status using ordinary string equality, so a match
        /// must be exact and case-sensitive. They are public static fields rather than constants,
        /// so reassigning one changes what every check in this class compares against.
        /// </summary>
        public static string ReportStatusReviewing = "Reviewing";
        public static string ReportStatusReviewed = "Reviewed";
        public static string ReportStatusReview = "Review";
        public static string ReportIncomplete = "Incomplete";
        /// <summary>
        /// ReportComplete holds the text "Unsigned", so each check against ReportComplete
        /// (CanReject, CanSubmitToRequestQA) is a check for the status "Unsigned".
        /// </summary>
        public static string ReportComplete = "Unsigned";
        public static string ReportStatusRejected = "Rejected"; 
        #endregion

        /// <summary>
        /// Raised through OnChanged only by the SubmissionMessage and SubmissionState setters;
        /// setting SubmissionStatus, the report, or the Word document fields raises nothing.
        /// </summary>
        public event ChangedEventHandler Changed;
        public delegate void ChangedEventHandler(object sender, System.EventArgs e);

        /// <summary>
        /// Tests Changed for null and then invokes it with this instance as sender. Being public
        /// and virtual, other code can raise the event directly and subclasses can override how it
        /// is raised.
        /// </summary>
        public virtual void OnChanged(System.EventArgs e)
        {
            if (Changed != null)
                Changed(this, e);
        }	
		/// <summary>
		/// The submit checks treat NotReadyForSubmit and FailedToSubmit alike as submittable and
		/// refuse ReadyForSubmit; CanSave refuses only ReadyForSubmit.
		/// </summary>
		public enum SubmissionStates
		{
			NotReadyForSubmit,
			ReadyForSubmit,
			FailedToSubmit
		}

        /// <summary>
        /// Numbering runs Complete=0 and Incomplete=1, then jumps to SubmittoQA=3, so
        /// SubmittoQAReviwer=4 through ReserveforQA=11; no member has the value 2. Inserting a
        /// member anywhere but the end shifts every later number.
        /// </summary>
        public enum SubmissionStatuses
        {
            Complete,Incomplete,SubmittoQA = 3,SubmittoQAReviwer,
            SelectQAforReview,SubmitCompleteQAWithoutEdit,SubmitCompleteQAWithEdit,
            SubmitInCompleteQAWithoutEdit,SubmitInCompleteQAWithEdit,SubmittoMT,ReserveforQA
        }

		/// <summary>
		/// Defaults to Complete (0). Unlike submissionState, changes to it are not announced
		/// through Changed.
		/// </summary>
		private SubmissionStatuses submissionStatus = SubmissionStatuses.Complete;

		private SubmissionStates submissionState = SubmissionStates.NotReadyForSubmit;
		/// <summary>
		/// Outside this assembly it is reachable only through the SuperScoreCard property.
		/// </summary>
		internal SuperScoreCard superScoreCard = null;
		/// <summary>
		/// Has no public setter, so only code in this assembly assigns it. CanEditContents,
		/// CanEditContentsExternalEdition and CanEditContentsQa require it to be non-null,
		/// separately from the global Managers relationships they also consult.
		/// </summary>
		internal SuperUserRelationships userRelationships = null;
		/// <summary>
		/// Stays -1 until code in this assembly assigns a user.
		/// </summary>
		internal int userId = -1;
		private string submissionMessage = "";
		/// <summary>
		/// Exposed read-only through SubmissionFailureCount; nothing in this class changes it.
		/// </summary>
		internal int submissionFailureCount = 0;
		/// <summary>
		/// Pairs with wordDocumentUnsavedBytes: WriteUnsavedBytes moves the bytes to disk, then
		/// clears the bytes and records the filename here.
		/// </summary>
		internal string wordDocumentFilename = null;
		internal byte[] wordDocumentUnsavedBytes = null;
		/// <summary>
		/// The wrapped report, reachable both as this public field and through the Report and
		/// ReportEx properties. The property getters throw when it is null; reading the field
		/// directly, as many checks below do, throws NullReferenceException instead.
		/// </summary>
		public ReportEx report = null;
		private SuperReport localReport = null;
		/// <summary>
		/// False for reports made by the constructors; within this class only CreateInstance sets
		/// it to true. Many Can... checks branch on it through IsNewReport.
		/// </summary>
		internal bool isNewReport = false;
		/// <summary>
		/// Created eagerly, and nothing in this class reassigns it, so AttachedSuperVoice returns
		/// this instance.
		/// </summary>
		private SuperVoice attachedSuperVoice = new SuperVoice();
		


        /// <summary>
        /// Builds an empty report in which every nested object exists (dictating and signing
        /// physicians, an order with its own physician and patient, patient, history, worktype,
        /// both transcriptionists, voice, both QA reviewers) and routingSlips is an empty array.
        /// Code that dereferences these, such as GetCustomProperties and IsValid, then finds
        /// objects rather than nulls. CreateInstance relies on this before filling the fields and
        /// the additionalOrders array.
        /// </summary>
        public SuperReport()
		{

			// initialize the report
			this.report = new ReportEx();
			this.report.dictating = new Physician();
			this.report.signing = new Physician();
			// The order comes from a throwaway SuperOrder; its orderingPhysician and patient are
			// then replaced with fresh objects, so order.patient is a different Patient instance
			// from report.patient.
			this.report.order = new SuperOrder().order;
			this.report.order.orderingPhysician = new Physician();
			this.report.order.patient = new Patient();
			this.report.originalTranscriptionist = new Transcriptionist();
			this.report.patient = new Patient();
			this.report.reportHistory = new ReportHistory();
			this.report.reportWorktype = new ReportWorktype();
			this.report.routingSlips = new RoutingSlip[0];
			this.report.transcriptionist = new Transcriptionist();
			this.report.voice = new SuperVoice().Voice;
            this.report.originalQAReviewer = new QAReviewer();
            this.report.currentQAReviewer = new QAReviewer();
		}
		/// <summary>
		/// Goes through the Report setter, which copies the members of report into a new ReportEx
		/// instead of keeping the passed object.
		/// </summary>
		public SuperReport(Report report)
		{
			this.Report = report;
		}
		/// <summary>
		/// Keeps the given ReportEx instance itself, so edits through this wrapper are edits to the
		/// caller's object. A null argument is accepted here and only reported when a getter is
		/// used.
		/// </summary>
		public SuperReport(ReportEx report)
		{
			this.ReportEx = report;
		}
        /// <summary>
        /// XmlIgnore keeps the score card out of XML serialization of this object.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public SuperScoreCard SuperScoreCard
        {
            get { return superScoreCard; }
            set { superScoreCard = value; }
        }
		#region public methods
		/// <summary>
		/// Returns the transcription ID as a string
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Returns null or an empty string when no transaction ID is set, and reads the field
			// directly, so a missing report throws NullReferenceException.
			return report.transId;
		}
		#endregion

		#region public properties
        /// <summary>
        /// Retrieve the user relationships, if assigned to the report.
        /// </summary>
        public SuperUserRelationships UserRelationships
        {
            get { return userRelationships; }
        }
        /// <summary>
        /// Retrieve the user id, if assigned to the report.
        /// </summary>
		public int UserId 
		{
			get { return userId; }
		}
        /// <summary>
        /// If a submission failed, this stores why it failed.
        /// </summary>
		public string SubmissionMessage 
		{
			get { return submissionMessage; }
			// Every assignment raises Changed, even when the new message equals the old one.
			set 
			{ 
				submissionMessage = value; 
				OnChanged(EventArgs.Empty);
			}
		} 

        /// <summary>
        /// Retrieve the number of times a submission of this report
        /// has failed.
        /// </summary>
		public int  SubmissionFailureCount
		{
			get { return submissionFailureCount; }
		} 
		public string WordDocumentFilename 
		{
			get { return wordDocumentFilename; }
			set { wordDocumentFilename = value; }
		}
		public byte[] WordDocumentUnsavedBytes 
		{
			get { return wordDocumentUnsavedBytes; }
			set { wordDocumentUnsavedBytes = value; }
		}
		/// <summary>
		/// Plain storage; unlike SubmissionState, setting it raises no Changed event.
		/// </summary>
		public SubmissionStatuses SubmissionStatus
		{
			get { return submissionStatus; }
			set { submissionStatus = value; }
		}
		public SubmissionStates SubmissionState
		{
			get { return submissionState; }
			// Raises Changed on every assignment, including a repeat of the current value.
			set 
			{ 
				submissionState = value; 
				OnChanged(EventArgs.Empty);
			}
		}
		public Report Report
		{
            // The passed object is not stored; setReportMember copies its members into a new
            // ReportEx.
            set { setReportMember(value); }
			get 
            { 
                // Throws ApplicationException rather than returning null, so every Can... property
                // that reads this.Report fails the same way when no report is attached.
                if (this.report == null)
					throw new ApplicationException("Report object is null");
				return this.report;
			}
		}

        /// <summary>
        /// Nested objects are taken from r by reference, not copied. Later edits through this
        /// wrapper therefore also change r's physicians, order, patient and so on.
        /// </summary>
        private void setReportMember(Report r)
        {
           
            // Starts from a fresh ReportEx, so members not assigned below, such as signing and
            // additionalOrders, keep the initial value of a new ReportEx rather than coming from
            // r. A null r throws NullReferenceException at the first read.
            this.report = new ReportEx();
            this.report.dictating = r.dictating;
            this.report.order = r.order;
            // The null check lets a report without an order pass through without throwing.
            if (r.order != null)
            {
            this.report.order.orderingPhysician = r.order.orderingPhysician;
            this.report.order.patient = r.order.patient;
            }
            this.report.originalTranscriptionist = r.originalTranscriptionist;
            this.report.patient = r.patient;
            this.report.reportHistory = r.reportHistory;
            this.report.reportWorktype = r.reportWorktype;
            this.report.routingSlips = r.routingSlips;
            this.report.transcriptionist = r.transcriptionist;
            this.report.voice = r.voice;
            this.report.displayId = r.displayId;
            this.report.documentType = r.documentType;
            this.report.downloaded = r.downloaded;
            this.report.firstReportInTrans = r.firstReportInTrans;
            this.report.globalTelsarixReportId = r.globalTelsarixReportId;
            this.report.globalTelsarixTransId = r.globalTelsarixTransId;
            this.report.id = r.id;
            this.report.lastModifiedDate = r.lastModifiedDate;
            this.report.lastNoteDate = r.lastNoteDate;
            // The QA reviewers are not taken from r; both start as new, empty QAReviewer objects.
            this.report.originalQAReviewer = new QAReviewer();
            this.report.currentQAReviewer = new QAReviewer();
            this.report.reportCreationDate = r.reportCreationDate;
            this.report.searchBeginCreationDate = r.searchBeginCreationDate;
            this.report.searchBeginDateOfService = r.searchBeginDateOfService;
            this.report.searchBeginLastModifiedDate = r.searchBeginLastModifiedDate;
            this.report.searchEndCreationDate = r.searchEndCreationDate;
            this.report.searchEndDateOfService = r.searchEndDateOfService;
            this.report.searchEndLastModifiedDate = r.searchEndLastModifiedDate;
            this.report.searchIncomplete = r.searchIncomplete;
            this.report.searchRejected = r.searchRejected;
            this.report.searchSigned = r.searchSigned;
            this.report.searchUnsigned = r.searchUnsigned;
            this.report.signDate = r.signDate;
            this.report.signoffPhysicianId = r.signoffPhysicianId;
            this.report.status = r.status;
            this.report.tag = r.tag;
            this.report.templateName = r.templateName;
            this.report.transAccount = r.transAccount;
            this.report.transId = r.transId;
            this.report.transThreadCurrentReportId = r.transThreadCurrentReportId;
            this.report.voiceId = r.voiceId;
        }

		public ReportEx ReportEx
		{
			// Stores the reference as given with no null check; a null is only reported later, by
			// a getter.
			set { this.report = value; }
			get 
			{
				if (this.report == null)
					throw new ApplicationException("ReportEx object is null");
				return this.report;
			}
		}
		public SuperReport LocalReport
		{
			set { this.localReport = value; }
			get { return this.localReport; }
		}
		#endregion
		
		#region private properties

		// conditions that must be checked
        public bool CanDeleteLocal
        {
            // True exactly when IsNewReport is true.
            get
            {
                if (this.IsNewReport)
                {
                    return true;
                }
                return false;
            }
        }

        public bool CanPreview
        {
            get
            {
                // Managers.Edition is a shared global value; when it is 1, each property with two
                // rules defers to its ...ExternalEdition variant or returns a fixed value,
                // otherwise the main rule applies.
                if (Managers.Edition == 1)
                {
                    return CanPreviewExternalEdition;
                }
                else
                {
                    // True only for a non-new report whose status is not "Rejected" and whose
                    // trans account is among the current user's transcriptionist accounts. The ||
                    // short-circuits, so for a new report neither the status nor Managers is read.
                    return !(this.IsNewReport ||
                    this.report.status == ReportStatusRejected ||
                    !Managers.TransAccountManager.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Report.transAccount)
                    );
                }
            }
        }

        private bool CanPreviewExternalEdition
        {
            get
            {
                // Under Edition 1, preview depends only on the report not being new; status and
                // account do not matter.
                return !(this.IsNewReport);
            }
        }


        public bool CanView
        {
            get
            {
                if (Managers.Edition == 1)
                {
                    return false;
                }
                else
                {
                    // The double negation reduces to: not new and status equal to "Rejected". A
                    // new report, or any other status, gives false.
                    if (!(this.IsNewReport ||
                    this.report.status != ReportStatusRejected
                    ))
                    {
                        return true;
                    }
                    return false;
                }
            }
        }


        public bool CanSave 
		{
			get 
			{
				// Example: a new report in state FailedToSubmit can be saved; once the state is
				// ReadyForSubmit, or for any report not created through CreateInstance, it cannot.
				if (this.IsNewReport &&
					this.SubmissionState != SubmissionStates.ReadyForSubmit)
				{
					return true;
				}
				return false;
			}
		}
		// remote conditions
		public bool CanDeleteRemote 
		{
			get 
			{
				// none yet
				return false;
			}
		}
		public bool CanEditProperties 
		{
			get 
			{
                if (Managers.Edition == 1)
                {
                    return CanEditPropertiesExternalEdition;
                }
				// && binds tighter than ||, so this reads: new report, or (account among the
				// user's transcriptionist accounts and status not "Review", "Reviewing" or
				// "Rejected"). A new report passes without any Managers lookup.
				if (this.IsNewReport ||
						 (Managers.TransAccountManager.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Report.transAccount)) &&
                         (   this.report.status  != ReportStatusReview &&
							 this.report.status  != ReportStatusReviewing &&
                             this.report.status  != ReportStatusRejected)
					)
				{
					return true;
				}
				return false;
			}
		}
        private bool CanEditPropertiesExternalEdition
        {
            get
            {
                // Same shape as the main rule, but only "Review" and "Reviewing" block editing, so
                // a "Rejected" report in one of the user's accounts can still have its properties
                // edited.
                if (this.IsNewReport || 
					    (Managers.TransAccountManager.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Report.transAccount)) &&
                         (this.report.status != ReportStatusReview &&
							 this.report.status != ReportStatusReviewing ))
					
				{
					return true;
				}
                return false;
            }
        }
		public bool CanEditPropertiesQa
		{
			get 
			{
				// The reverse of the general edit rule: only a non-new report, in one of the
				// user's transcriptionist accounts, with status exactly "Reviewing", qualifies.
				if (!this.IsNewReport &&
							(Managers.TransAccountManager.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Report.transAccount)) &&
							this.report.status  == ReportStatusReviewing)
				{
					return true;
				}
				return false;
			}
		}
		public bool CanEditContents		
		{
			get 
			{
                if (Managers.Edition == 1)
                {
                    return CanEditContentsExternalEdition;
                }
                else
                {
                    // Besides the tests in CanEditProperties, the non-new branch needs this
                    // report's own UserRelationships to be non-null. Example: a non-new report
                    // with status "Incomplete" in the user's account but no UserRelationships
                    // assigned gives false, while any new report gives true.
                    if (this.IsNewReport ||
                               (this.UserRelationships != null &&
                                 (Managers.TransAccountManager.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Report.transAccount)) &&
                                     this.report.status != ReportStatusReview &&
                                     this.report.status != ReportStatusReviewing &&
                            this.report.status != ReportStatusRejected)
                               )
                    {
                        return true;
                    }
                }
                return false;
			}
		}
        public bool CanEditContentsExternalEdition
        {
            get
            {
                // Differs from the main rule only by letting a "Rejected" report through.
                if (this.IsNewReport ||
                           (this.UserRelationships != null &&
                             (Managers.TransAccountManager.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Report.transAccount)) &&
                                 this.report.status != ReportStatusReview &&
                                 this.report.status != ReportStatusReviewing )
                           )
                {
                    return true;
                }
                return false;
            }
        }
		public bool CanEditContentsQa
		{
			get 
			{
                // Unlike CanEditPropertiesQa, membership is checked in the QAReviewer account list
                // rather than the Transcriptionist one, and UserRelationships must be set.
                if ((!this.IsNewReport) &&
                      this.UserRelationships != null &&
                      (Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount)) &&
                       this.report.status == ReportStatusReviewing)
				{
					return true;
				}
				return false;
			}
		}
		public bool CanSubmit 
		{
			get 
			{
                if (Managers.Edition == 1)
                {
                    return CanSubmitExternalEdition;
                }
                // Each refusal returns early, in this order: QA-only account, trainee role, an
                // unscored "Reviewing" report, then the test for a new report not yet ready.
                SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                // An account flagged AllowsQASubmissionsOnly refuses plain submission for every
                // user.
                if (transAccount. AllowsQASubmissionsOnly)
                {
                    return false;
                }
                // Trainee membership for the report's account blocks submission regardless of
                // status or state.
                if (Managers.TransAccountManager.UserRelationships.Trainee.TransAccounts.Contains(this.Report.transAccount))
                {
                    return false;
                }
                
                		// local QA with state: Reviewing and score card status is none should not be submitted
				if ( this.Report.status  == ReportStatusReviewing && report.scorecardStatus == 0)
                {
                    return false;
                }
				// Example: a new report in state FailedToSubmit with status "Incomplete", on an
				// account that allows normal submissions and where the user is not a trainee,
				// gives true; the same report in ReadyForSubmit gives false.
				if (this.IsNewReport &&
					(this.SubmissionState ==  SubmissionStates.NotReadyForSubmit ||
					 this.SubmissionState == SubmissionStates.FailedToSubmit))
				{
					return true;
				}
				return false;
			}
		}
        public bool CanSubmitExternalEdition
        {
            get
            {
                // Same as CanSubmit without the test on "Reviewing" and the score card.
                SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                if (transAccount.AllowsQASubmissionsOnly)
                {
                    return false;
                }
                if (Managers.TransAccountManager.UserRelationships.Trainee.TransAccounts.Contains(this.Report.transAccount))
                {
                    return false;
                }
                

                if (this.IsNewReport &&
                    (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
                    this.SubmissionState == SubmissionStates.FailedToSubmit))
                {
                    return true;
                }
                return false;
            }
        }
        public bool CanSubmitInComplete
        {
            get
            {
                if (Managers.Edition == 1)
                {
                    // Under Edition 1 this returns CanSubmitExternalEdition, the same value
                    // CanSubmit gives there.
                    return CanSubmitExternalEdition;
                }
                SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                if (transAccount.AllowsQASubmissionsOnly)
                {
                    return false;
                }
                if (Managers.TransAccountManager.UserRelationships.Trainee.TransAccounts.Contains(this.Report.transAccount))
                {
                    return false;
                }
                // local QA with state: Reviewing and score card status is none should not be submitted
                if (this.Report.status == ReportStatusReviewing && report.scorecardStatus == 0)
                {
                    return false;
                }
                // Editor with edit, MT/Editor without edit, QA without score can pass here.
                if (this.Report.status == ReportStatusReviewing 
                    && report.scorecardStatus == 1)
                {
                    return true;
                }
                if (this.IsNewReport &&
                    (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
                     this.SubmissionState == SubmissionStates.FailedToSubmit))
                {
                    // Interception rule, repeated in the QA submit checks: when
                    // isInterceptionEnabled is 1, submission needs at least one interception
                    // detail for the user and isFullInterception(account, dictating physician id,
                    // user id as text) to be false. Example: enabled with zero details gives
                    // false; enabled, two details, not full gives true; not enabled gives true.
                    if (transAccount.TransAccount.isInterceptionEnabled == 1)
                    {
                        //current trans account support clinical trial                        
                        if (Managers.TransAccountManager.UserRelationships.InterceptionDetails.interceptionDetails.Count > 0)
                        {
                            
                            // Reads this.Report.dictating.id, so a report without a dictating
                            // physician throws here.
                            if (Managers.TransAccountManager.isFullInterception(this.Report.transAccount, this.Report.dictating.id, Managers.UserId.ToString()))
                            {
                                //current report's user has full clinical trial right, it can not submit directly.
                                return false;
                            }
                            else
                            {
                                return true;
                            }
                        }
                        else
                        {
                            return false;
                        }                        
                    }
                    return true;
                }   
               
                return false;
            }
        }
        public bool CanSubmitWithScorecard
        {
            get
            {
                if (Managers.Edition == 1)
                {
                    return false;
                }
                SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                if (transAccount.AllowsQASubmissionsOnly)
                {
                    return false;
                }
                if (Managers.TransAccountManager.UserRelationships.Trainee.TransAccounts.Contains(this.Report.transAccount))
                {
                    return false;
                }
                // All conditions must hold: new, not yet ready, isScoringEnabled exactly 1, status
                // "Reviewing" and scorecardStatus exactly 0, the pairing that CanSubmit and
                // CanSubmitInComplete refuse.
                if (this.IsNewReport &&
					(this.SubmissionState ==  SubmissionStates.NotReadyForSubmit ||
                     this.SubmissionState == SubmissionStates.FailedToSubmit) &&
                     transAccount.TransAccount.isScoringEnabled == 1 &&
                     this.Report.status == ReportStatusReviewing &&
                     report.scorecardStatus == 0)
				{
					return true;
				}
                return false;
            }
        }
        /// <summary>
        /// it used for scorecard popup
        /// </summary>
        public bool CanSubmitToRequestQA
        {
            get
            {
                // Edition 1 never allows this.
                if (Managers.Edition == 1)
                {
                    return false;
                }
                else
                {
                    // Only a new report not yet ReadyForSubmit is considered; status "Reviewing",
                    // "Unsigned" or "Incomplete" then rules it out before the account is looked
                    // up.
                    if (this.IsNewReport && ((SubmissionState == SubmissionStates.NotReadyForSubmit)
                        || (SubmissionState == SubmissionStates.FailedToSubmit)))
                    {
                        if (this.report.status == ReportStatusReviewing
                            || this.report.status == ReportComplete
                            || this.report.status == ReportIncomplete)
                        {
                            return false;
                        }
                        
                        // Same interception rule as CanSubmitInComplete.
                        SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                        if (transAccount.TransAccount.isInterceptionEnabled == 1)
                        {
                            //current trans account support clinical trial                        
                            if (Managers.TransAccountManager.UserRelationships.InterceptionDetails.interceptionDetails.Count > 0)
                            {                                
                                if (Managers.TransAccountManager.isFullInterception(this.Report.transAccount, this.Report.dictating.id, Managers.UserId.ToString()))
                                {
                                    //current report's user has full clinical trial right, it can not submit directly.
                                    return false;
                                }
                                else
                                {
                                    return true;
                                }
                            }
                            else
                            {
                                return false;
                            }
                        }
                        
                        return true;
                    }
                    return false;
                }
            }
        }
        /// <summary>
        /// used for Submit to QAUser Menu.
        /// </summary>
        public bool CanSubmitToQAUser
        {
            get
            {
                if (Managers.Edition == 1)
                {
                    return CanSubmitToQAUserExternalEdition;
                }
                else
                {

                    // Outside Edition 1 the interception rule does not apply; new, not ready, and
                    // status "Reviewing" are enough.
                    if (this.IsNewReport &&
                       (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
                        this.SubmissionState == SubmissionStates.FailedToSubmit))
                    {
                        if (this.report.status == ReportStatusReviewing)
                        {
                            return true;
                        }
                        return false;
                    }
                    return false;
                }
            }
        }
        public bool CanSubmitToQAUserExternalEdition
        {
            get
            {
                // Ignores status entirely; only newness, submission state and the interception
                // rule count.
                if (this.IsNewReport &&
                  (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
                   this.SubmissionState == SubmissionStates.FailedToSubmit))
                {
                    SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                    if (transAccount.TransAccount.isInterceptionEnabled == 1)
                    {
                        //current trans account support clinical trial                        
                        if (Managers.TransAccountManager.UserRelationships.InterceptionDetails.interceptionDetails.Count > 0)
                        {
                            if (Managers.TransAccountManager.isFullInterception(this.Report.transAccount, this.Report.dictating.id, Managers.UserId.ToString()))
                            {
                                //current report's user has full clinical trial right, it can not submit directly.
                                return false;
                            }
                            else
                            {
                                return true;
                            }
                        }
                        else
                        {
                            return false;
                        }
                    }
                    return true;
                }
                return false;
                
            }
        }
        /// <summary>
        /// used for Submit to QA Menu.
        /// </summary>
        public bool CanSubmitToQA
        {
            get
            {
                // Outside Edition 1 this is always false.
                if (Managers.Edition == 1)
                {
                    return CanSubmitToQAExternalEdition;
                }
                return false;                
            }
        }
        public bool CanSubmitToQAExternalEdition
        {
            get
            {
                // The same test as CanSubmitToQAUserExternalEdition.
                if (this.IsNewReport && ((SubmissionState == SubmissionStates.NotReadyForSubmit)
                  || (SubmissionState == SubmissionStates.FailedToSubmit)))
                {
                    SuperTransAccount transAccount = Managers.TransAccountManager.GetTransAccount(this.ReportEx.transAccount);
                    if (transAccount.TransAccount.isInterceptionEnabled == 1)
                    {
                        //current trans account support clinical trial                        
                        if (Managers.TransAccountManager.UserRelationships.InterceptionDetails.interceptionDetails.Count > 0)
                        {
                            if (Managers.TransAccountManager.isFullInterception(this.Report.transAccount, this.Report.dictating.id, Managers.UserId.ToString()))
                            {
                                //current report's user has full clinical trial right, it can not submit directly.
                                return false;
                            }
                            else
                            {
                                return true;
                            }
                        }
                        else
                        {
                            return false;
                        }
                    }                    
                    return true;
                }                
                return false;
            }
        }

        /// <summary>
        /// used for ReviewingSameWindowMain_m_SubmitToQAUserWithScoreToolStripMenuItem_Click
        /// it used for QA scorecard test.
        /// </summary>
        public bool CanSubmitToQAUserWithScore
        {
            get
            {
                
                if (Managers.Edition == 1)                
                {
                    return false;
                }
                else
                {
                    // Needs status "Reviewing" with scorecardStatus 0, the unscored case that
                    // CanSubmit refuses.
                    if (this.IsNewReport && ((SubmissionState == SubmissionStates.NotReadyForSubmit)
                        || (SubmissionState == SubmissionStates.FailedToSubmit)))
                    {
                        if (this.report.status == ReportStatusReviewing
                            && report.scorecardStatus == 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    return false;
                }
            }
        }

        public bool CanShowRequestQANote
        {
            get
            {
                
                if (Managers.Edition == 1)
                {
                    return false;
                }
                else
                {
                    // No newness or submission-state check; QATypeIndicator must be exactly 1.
                    if (this.report.status == ReportStatusReviewing &&
                        report.QATypeIndicator == 1 &&
                        Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount))
                    {
                        return true;
                    }
                    return false;
                }
            }
        }

        public bool CanSelectForQA
        {
            get
            {
                // Consults neither IsNewReport nor Managers.Edition; status "Review" plus
                // QAReviewer membership is enough.
                if (this.report.status == ReportStatusReview &&
                        Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount))
				{
					return true;
				}
				return false;
			}
		}
        public bool CanPunt
        {
            get
            {
                // Same inputs as CanEditContentsQa except that this report's UserRelationships may
                // be null.
                if ((!this.IsNewReport) &&
                    this.report.status == ReportStatusReviewing &&
                    Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount))
                {
                    return true;
                }               
                return false;
            }
        }
        public bool CanSendToQAUserForRejectReport
        {
            get
            {
                if (Managers.Edition == 1)
                {
                    return false;
                }
                else
                {
                    // QAManagement membership, not QAReviewer, grants this and CanReject.
                    if ((!this.IsNewReport)
                        && (this.report.status == ReportStatusRejected)
                        && Managers.TransAccountManager.UserRelationships.QAManagement.TransAccounts.Contains(this.Report.transAccount))
                    {
                        return true;
                    }
                    return false;
                }
            }
        }
        public bool CanReject
        {
            get
            {
                // The rejectable statuses are "Unsigned" (ReportComplete) and "Incomplete", on a
                // non-new report.
                if ((!this.IsNewReport) &&
                    (this.report.status == ReportComplete || this.report.status == ReportIncomplete) &&
                    Managers.TransAccountManager.UserRelationships.QAManagement.TransAccounts.Contains(this.Report.transAccount))
                   
                {
                    return true;
                }
                return false;
            }
        }
        public bool CanReserveForQA
        {
            get
            {
                
                // Uses the TranscriptionistManager list; status "Review" or "Reviewing" qualifies.
                if (!(this.IsNewReport) &&
                    (Managers.TransAccountManager.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Report.transAccount)) &&
                     (this.report.status == ReportStatusReview || this.report.status == ReportStatusReviewing)
                    )
                {
                    return true;
                }
                return false;
            }
        }
		public bool CanSubmitToMTwithEdits
		{
			get 
			{
                // Outside Edition 1 both MT submit checks are always false.
                if (Managers.Edition == 1)
                {
                    return CanSubmitToMTwithEditsExternalEdition;
                }
				return false;
			}
		}
        public bool CanSubmitToMTwithEditsExternalEdition
        {
            get
            {
                // "With edits" needs a new report, whereas "without edits" below needs a non-new
                // report plus QAReviewer membership.
                if (this.IsNewReport &&
				      (this.ReportEx.status == ReportStatusReviewing) &&
					  (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
					 this.SubmissionState == SubmissionStates.FailedToSubmit))
				{
					return true;
				}
				return false;
            }
        }
		public bool CanSubmitToMTwithoutEdits
		{
			get 
			{
                if (Managers.Edition == 1)
                {
                    return CanSubmitToMTwithoutEditsExternalEdition;
                }
				return false;
			}
		}
        public bool CanSubmitToMTwithoutEditsExternalEdition
        {
            get
            {
                if ((!this.IsNewReport) &&
                    (this.ReportEx.status == ReportStatusReviewing) &&
                    Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount) &&
                    (this.SubmissionState == SubmissionStates.NotReadyForSubmit || this.SubmissionState == SubmissionStates.FailedToSubmit))
                {
                    return true;
                }
                return false;
            }
        }

		public bool CanComplete
		{
			get 
			{
                if (Managers.Edition == 1)
                {
                    return CanCompleteExternalEdition;
                }
                // The condition is the same as in CanCompleteExternalEdition, so Edition does not
                // change the result; the same holds for CanIncomplete.
                if ((!this.IsNewReport) &&
				      (this.ReportEx.status == ReportStatusReviewing) &&
                       (Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount)) &&
					  (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
					 this.SubmissionState == SubmissionStates.FailedToSubmit))
				{
					return true;
				}
				return false;
			}
		}
        public bool CanCompleteExternalEdition
        {
            get
            {
                if ((!this.IsNewReport) &&
                      (this.ReportEx.status == ReportStatusReviewing) &&
                     (Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount)) &&
                      (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
                     this.SubmissionState == SubmissionStates.FailedToSubmit))
                {
                    return true;
                }
                return false;
            }
        }

		public bool CanIncomplete
		{
			get 
			{
                if (Managers.Edition == 1)
                {
                    return CanIncompleteExternalEdition;
                }
                if ((!this.IsNewReport) &&
				      (this.ReportEx.status == ReportStatusReviewing) &&
                      Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount) &&
					  (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
					 this.SubmissionState == SubmissionStates.FailedToSubmit))
				{
					return true;
				}
				return false; 
			}
		}

        public bool CanIncompleteExternalEdition
        {
            get
            {
                if ((!this.IsNewReport) &&
                      (this.ReportEx.status == ReportStatusReviewing) &&
                      Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount) &&
                      (this.SubmissionState == SubmissionStates.NotReadyForSubmit ||
                     this.SubmissionState == SubmissionStates.FailedToSubmit))
                {
                    return true;
                }
                return false;
            }
        }
		public bool CanViewQaDetails
		{
			get 
			{
				// none yet
				return false;
			}
		}
		public bool CanGetVoice 
		{
			get 
			{
				// Voice retrieval needs a non-empty transaction ID and any status other than
				// "Review"; a missing report throws, because the field is read directly.
				if ((report.transId == null || report.transId == "") ||
					report.status == ReportStatusReview)
				{
					return false;
				}
				return true;
			}
		}
        public bool IsPureQAReviewer
        {
            get
            {
                // Order matters: TranscriptionistManager membership wins and gives false even when
                // the user is also a QA reviewer or trainee for the account.
                if (Managers.TransAccountManager.UserRelationships.TranscriptionistManager.TransAccounts.Contains (this.Report.transAccount))
                {
                    return false;
                }
                // Trainee membership counts the same as QAReviewer membership here.
                if (Managers.TransAccountManager.UserRelationships.QAReviewer.TransAccounts.Contains(this.Report.transAccount) ||
                    Managers.TransAccountManager.UserRelationships.Trainee.TransAccounts.Contains(this.Report.transAccount))
                {
                    return true;
                }
                return false;
            }
        }
        /// <summary>
        /// returns whether this report is considered new
        /// i.e. not downloaded yet
        /// </summary>
        public bool IsNewReport
		{
			// Read-only; within this class only CreateInstance sets the backing field to true.
			get 
			{
				return isNewReport;
			}
		}
		#endregion

		#region public methods
		/// <summary>
		/// Stores the unsaved bytes contained with the report
		/// (if any) to the file given and then resets the unsaved
		/// bytes property so they are not saved.
		/// </summary>
		/// <param name="filename">
		/// Fully qualified filename of file to write to.
		/// </param>
		public void WriteUnsavedBytes(string filename)
		{
			// make sure the file doesn't already exist
			if (File.Exists(filename))
			{
				// Checking first means an existing file is never overwritten; throwing here leaves
				// the bytes and filename untouched.
				throw new LoggedException("File " + filename + " already exists");
			} 
			
			// make sure there are bytes to write
			if (this.WordDocumentUnsavedBytes == null)
			{
				throw new LoggedException("WordDocumentUnsavedBytes cannot be null");
			} 
			
			// write the Word document to the specified filename
			IxneLia.SharedCode2.FileUtil.WriteFile(ref filename, ref wordDocumentUnsavedBytes);

			// set the values accordingly
			this.WordDocumentUnsavedBytes = null;
			// The bytes are cleared and the filename recorded only after WriteFile returns, so a
			// failed write keeps the bytes for another attempt. filename was passed by ref, so the
			// stored name is whatever that variable holds after the call.
			this.WordDocumentFilename = filename;
		}

		/// <summary>
		/// Joins each slip's physician as "first last", separated by ", "; with no slips the result
		/// is "". Example: slips for physicians (A, B) and (C, D) give "A B, C D". A null
		/// routingSlips array or slip physician throws NullReferenceException.
		/// </summary>
		public string GetRoutingSlipNames()
		{
			string names = "";
			foreach (RoutingSlip rs in report.routingSlips)
			{
				if (names != "")
				{
					names = names + ", ";
				}
				names = names + rs.physician.firstName + " " + rs.physician.lastName;
			}
			return names;
		}

		/// <summary>
		/// Builds a hashtable that can be attached to word documents
		/// and later used to get back this report.
		/// </summary>
		/// <returns></returns>
		public Hashtable GetCustomProperties()
		{
			// Keys are fixed strings that CreateInstance matches one for one, so renaming a key
			// here needs the same change there. Values go in as the report holds them, except the
			// two counts, which are stored as strings. A null nested object (signing, order,
			// patient, voice and so on) throws NullReferenceException.
			Hashtable ret = new Hashtable();
	
			// signing physician
			ret.Add("SigningId", report.signing.id);
			ret.Add("SigningLastName", report.signing.lastName);
			ret.Add("SigningFirstName", report.signing.firstName);
			ret.Add("SigningMiddleName", report.signing.middleName);
			ret.Add("SigningTitle", report.signing.title);

			// dictiating physician
			ret.Add("DictPhysicianId", report.dictating.id);
			ret.Add("DictPhysicianLastName", report.dictating.lastName);
			ret.Add("DictPhysicianFirstName", report.dictating.firstName);
			ret.Add("DictPhysicianMiddleName", report.dictating.middleName);
			ret.Add("DictPhysicianTitle", report.dictating.title);

			// other report props
			ret.Add("LastNoteDate", report.lastNoteDate);
			ret.Add("LastModifiedDate", report.lastModifiedDate);
			ret.Add("DOS", report.order.dateOfService);
			ret.Add("MTId", report.transcriptionist.id);
			ret.Add("MTLastName", report.transcriptionist.lastName);
			ret.Add("MTFirstName", report.transcriptionist.firstName);
			ret.Add("SignDate", report.signDate);
			ret.Add("Status", report.status);
			ret.Add("CreationDate", report.reportCreationDate);

			ret.Add("ReportId", report.id);
			ret.Add("TransAccount", report.transAccount);
			ret.Add("PatientId", report.patient.mrn);
			ret.Add("PatientLastName", report.patient.lastName);
			ret.Add("PatientFirstName", report.patient.firstName);
			// Order fields come from report.order and order.patient; in a default-built report
			// that patient is a separate object from report.patient, so the two patient groups of
			// keys can differ.
			ret.Add("OrderId", report.order.id);
			ret.Add("OrderDesc", report.order.description);
			ret.Add("OrderEnteredBy", report.order.enteredBy);
			ret.Add("OrderEnteredLoc", report.order.entryLocation);
			ret.Add("OrderEnteredOrg", report.order.enteringOrganization);
			ret.Add("OrderAssignedPOC", report.order.assignedPoc);
			ret.Add("OrderAssignedBuilding", report.order.assignedBuilding);
			ret.Add("OrderAssignedFloor", report.order.assignedFloor);
			ret.Add("OrderAssignedRoom", report.order.assignedRoom);
			ret.Add("OrderAssignedBed", report.order.assignedBed);
			ret.Add("OrderAssignedLocDesc", report.order.assignedLocDesc);
			ret.Add("OrderAdmitDate", report.order.admitDate);
			ret.Add("OrderDischargeDate", report.order.dischargeDate);
			ret.Add("OrderAccountNumber", report.order.accountNumber);
			ret.Add("OrderCreationDate", report.order.creationDate);
			ret.Add("OrderEncounterId", report.order.encounterId);
			ret.Add("OrderTag", report.order.tag);
			ret.Add("OrderPatientMRN", report.order.patient.mrn);
			ret.Add("OrderPatientLastName", report.order.patient.lastName);
			ret.Add("OrderPatientFirstName", report.order.patient.firstName);
			ret.Add("FileType", report.templateName);
			ret.Add("TransId", report.transId);
			ret.Add("globalTransId", report.globalTelsarixTransId);

			// report worktype
			ret.Add("WorkType", report.reportWorktype.name);
			ret.Add("WorkTypeDesc", report.reportWorktype.description);
			// JobNum carries voice.voiceId from the nested voice object, not the report's own
			// voiceId field.
			ret.Add("JobNum", report.voice.voiceId); // directly tied to report creation

			// report tag
			ret.Add("Tag", report.tag);

			// review type
			ret.Add("QAType", report.QATypeIndicator);

            // score card status
            ret.Add("ScoreCardStatus", report.scorecardStatus);
            
            // routing slips
			ret.Add("routingSlipCnt", report.routingSlips.Length.ToString());
			// Slip fields use the index as a key suffix. Example: two slips give routingSlipCnt
			// "2" and keys routingSlipId0, routingSlipLastName0, routingSlipFirstName0,
			// routingSlipId1 and so on; CreateInstance reads the count first and then looks these
			// keys up.
			for (int i = 0; i < report.routingSlips.Length; i++)
			{
				ret.Add("routingSlipId" + i, report.routingSlips[i].physician.id);
				ret.Add("routingSlipLastName" + i, report.routingSlips[i].physician.lastName);
				ret.Add("routingSlipFirstName" + i, report.routingSlips[i].physician.firstName);
			}

			// is autoorder
			ret.Add("IsAutoOrder", report.order.isAutoOrder);

			// additional orders
			ret.Add("additionalOrderCnt", report.additionalOrders.Length.ToString());
			// Additional orders follow the same pattern; the global order id uses the prefix
			// addgOrderId while the local id uses addOrderId. A null additionalOrders array throws
			// NullReferenceException.
			for (int i = 0; i < report.additionalOrders.Length; i++)
			{
				ret.Add("addOrderId" + i, report.additionalOrders[i].id);
				ret.Add("addgOrderId" + i, report.additionalOrders[i].telsarixGlobalOrderId);
				ret.Add("addOrderDesc" + i, report.additionalOrders[i].description);
				ret.Add("addOrderDOS" + i, report.additionalOrders[i].dateOfService);
				ret.Add("addOrderEnteredBy" + i, report.additionalOrders[i].enteredBy);
				ret.Add("addOrderEnteredLoc" + i, report.additionalOrders[i].entryLocation);
				ret.Add("addOrderEnteredOrg" + i, report.additionalOrders[i].enteringOrganization);
				ret.Add("addOrderAssignedPOC" + i, report.additionalOrders[i].assignedPoc);
				ret.Add("addOrderAssignedBuilding" + i, report.additionalOrders[i].assignedBuilding);
				ret.Add("addOrderAssignedFloor" + i, report.additionalOrders[i].assignedFloor);
				ret.Add("addOrderAssignedRoom" + i, report.additionalOrders[i].assignedRoom);
				ret.Add("addOrderAssignedBed" + i, report.additionalOrders[i].assignedBed);
				ret.Add("addOrderAssignedLocDesc" + i, report.additionalOrders[i].assignedLocDesc);
				ret.Add("addOrderAdmitDate" + i, report.additionalOrders[i].admitDate);
				ret.Add("addOrderDischargeDate" + i, report.additionalOrders[i].dischargeDate);
				ret.Add("addOrderAccountNumber" + i, report.additionalOrders[i].accountNumber);
				ret.Add("addOrderCreationDate" + i, report.additionalOrders[i].creationDate);
				ret.Add("addOrderEncounterId" + i, report.additionalOrders[i].encounterId);
				ret.Add("addOrderTag" + i, report.additionalOrders[i].tag);
			}
			
			return ret;
		}

		/// <summary>
		/// Builds a SuperReport from a hashtable containing the information.
		/// </summary>
		/// <param name="customProperties"></param>
		/// <returns></returns>
		public static SuperReport CreateInstance(Hashtable customProperties)
		{
			// Starts from the fully populated default report, so every assignment below lands on
			// an existing nested object, and marks it new, which the Can... checks depend on.
			SuperReport ret = new SuperReport();

			ret.isNewReport = true;
			
			int routingSlipCnt = 0;
			int additionalOrderCnt = 0;

			// Keys may arrive in any order: the counts are only recorded during the loop and the
			// arrays are built after it. Unknown keys, including the indexed routingSlip... and
			// addOrder... keys, fall through the switch. Each value is cast with (string), so a
			// non-string value throws InvalidCastException; a null value stays null, and
			// Convert.ToInt32 of a null string gives 0.
			foreach (string key in customProperties.Keys)
			{
				switch (key)
				{

					case "SigningId":
						ret.report.signing.id = (string)customProperties[key];
						break;
					case "SigningLastName":
						ret.report.signing.lastName = (string)customProperties[key];
						break;
					case "SigningFirstName":
						ret.report.signing.firstName = (string)customProperties[key];
						break;
					case "SigningMiddleName":
						ret.report.signing.middleName = (string)customProperties[key];
						break;
					case "SigningTitle":
						ret.report.signing.title = (string)customProperties[key];
						break;
					case "DictPhysicianId":
						ret.report.dictating.id = (string)customProperties[key];
						break;
					case "DictPhysicianLastName":
						ret.report.dictating.lastName = (string)customProperties[key];
						break;
					case "DictPhysicianFirstName":
						ret.report.dictating.firstName = (string)customProperties[key];
						break;
					case "DictPhysicianMiddleName":
						ret.report.dictating.middleName = (string)customProperties[key];
						break;
					case "DictPhysicianTitle":
						ret.report.dictating.title= (string)customProperties[key];
						break;
					case "LastNoteDate":
						ret.report.lastNoteDate = (string)customProperties[key];
						break;
					case "LastModifiedDate":
						ret.report.lastModifiedDate = (string)customProperties[key];
						break;
					case "DOS":
						ret.report.order.dateOfService = (string)customProperties[key];
						break;
					case "MTId":
						ret.report.transcriptionist.id = (string)customProperties[key];
						break;
					case "MTLastName":
						ret.report.transcriptionist.lastName = (string)customProperties[key];
						break;
					case "MTFirstName":
						ret.report.transcriptionist.firstName = (string)customProperties[key];
						break;
					case "SignDate":
						ret.report.signDate = (string)customProperties[key];
						break;
					case "Status":
						ret.report.status = (string)customProperties[key];
						break;
					case "CreationDate":
						ret.report.reportCreationDate = (string)customProperties[key];
						break;
					case "ReportId":
						ret.report.id = (string)customProperties[key];
						break;
					case "TransAccount":
						ret.report.transAccount = (string)customProperties[key];
						// TransAccount is written to both the report and its order, the only key
						// that sets two fields.
						ret.report.order.transAccount = (string)customProperties[key];
						break;
					case "PatientId":
						ret.report.patient.mrn = (string)customProperties[key];
						break;
					case "PatientLastName":
						ret.report.patient.lastName = (string)customProperties[key];
						break;
					case "PatientFirstName":
						ret.report.patient.firstName = (string)customProperties[key];
						break;
					case "OrderId":
						ret.report.order.id = (string)customProperties[key];
						break;
					case "FileType":
						ret.report.templateName = (string)customProperties[key];
						break;
					case "TransId":
						ret.report.transId = (string)customProperties[key];
						break;
					case "globalTransId":
						ret.report.globalTelsarixTransId = (string)customProperties[key];
						break;

					case "WorkType":
						ret.report.reportWorktype.name = (string)customProperties[key];
						break;
					case "WorkTypeDesc":
						ret.report.reportWorktype.description = (string)customProperties[key];
						break;
					case "JobNum":
						ret.report.voice.voiceId = (string)customProperties[key];
						break;
					case "Tag":
						ret.report.tag = (string)customProperties[key];
						break;
					case "routingSlipCnt":
						// Convert.ToInt32 throws FormatException for text that is not an integer,
						// which aborts the whole rebuild.
						routingSlipCnt = Convert.ToInt32((string)customProperties[key]);
						break;
					case "OrderDesc":
						ret.report.order.description = (string)customProperties[key];
						break;
					case "OrderEnteredBy":
						ret.report.order.enteredBy = (string)customProperties[key];
						break;
					case "OrderEnteredLoc":
						ret.report.order.entryLocation = (string)customProperties[key];
						break;
					case "OrderEnteredOrg":
						ret.report.order.enteringOrganization = (string)customProperties[key];
						break;
					case "OrderAssignedPOC":
						ret.report.order.assignedPoc = (string)customProperties[key];
						break;
					case "OrderAssignedBuilding":
						ret.report.order.assignedBuilding = (string)customProperties[key];
						break;
					case "OrderAssignedFloor":
						ret.report.order.assignedFloor = (string)customProperties[key];
						break;
					case "OrderAssignedRoom":
						ret.report.order.assignedRoom = (string)customProperties[key];
						break;
					case "OrderAssignedBed":
						ret.report.order.assignedBed = (string)customProperties[key];
						break;
					case "OrderAssignedLocDesc":
						ret.report.order.assignedLocDesc = (string)customProperties[key];
						break;
					case "OrderAdmitDate":
						ret.report.order.admitDate = (string)customProperties[key];
						break;
					case "OrderAccountNumber":
						ret.report.order.accountNumber = (string)customProperties[key];
						break;
					case "OrderDischargeDate":
						ret.report.order.dischargeDate = (string)customProperties[key];
						break;
					case "OrderCreationDate":
						ret.report.order.creationDate = (string)customProperties[key];
						break;
					case "OrderEncounterId":
						ret.report.order.encounterId = (string)customProperties[key];
						break;
					case "OrderTag":
						ret.report.order.tag = (string)customProperties[key];
						break;
					case "OrderPatientMRN":
						ret.report.order.patient.mrn = (string)customProperties[key];
						break;
					case "OrderPatientLastName":
						ret.report.order.patient.lastName = (string)customProperties[key];
						break;
					case "OrderPatientFirstName":
						ret.report.order.patient.firstName = (string)customProperties[key];
						break;
					case "additionalOrderCnt":
						additionalOrderCnt = Convert.ToInt32((string)customProperties[key]);
						break;

					case "QAType":
						ret.report.QATypeIndicator = Convert.ToInt32 ((string)customProperties[key]);
						break;
                    // scorecardStatus drives the "Reviewing" checks in CanSubmit,
                    // CanSubmitInComplete, CanSubmitWithScorecard and CanSubmitToQAUserWithScore;
                    // an absent key leaves the value a new ReportEx starts with.
                    case "ScoreCardStatus":
                        ret.report.scorecardStatus = Convert.ToInt32((string)customProperties[key]);
                        break;
					case "IsAutoOrder":
						ret.report.order.isAutoOrder = Convert.ToInt32((string)customProperties[key]);
						break;

				}
			}

			
			// routing slip
			ret.report.routingSlips = new RoutingSlip[routingSlipCnt];
			// The array is always created, empty when the count is 0 or absent. A missing indexed
			// key reads as null from the Hashtable, leaving that slip field null. A negative count
			// makes the array creation throw OverflowException.
			if (routingSlipCnt > 0)
			{
				for (int i = 0; i < routingSlipCnt; i++)
				{
					ret.report.routingSlips[i] = new RoutingSlip();
					ret.report.routingSlips[i].physician = new Physician();
					ret.report.routingSlips[i].physician.id = (string)customProperties["routingSlipId" + i];
					ret.report.routingSlips[i].physician.lastName = (string)customProperties["routingSlipLastName" + i];
					ret.report.routingSlips[i].physician.firstName = (string)customProperties["routingSlipFirstName" + i];
				}
			}

			// additional orders
			ret.report.additionalOrders = new Order[additionalOrderCnt];
			// Same scheme as the slips: one new Order per counted index, with each field read from
			// its suffixed key and null where a key is missing.
			if (additionalOrderCnt > 0)
			{
				for (int i = 0; i < additionalOrderCnt; i++)
				{
					ret.report.additionalOrders[i] = new Order();
					ret.report.additionalOrders[i].telsarixGlobalOrderId = (string)customProperties["addgOrderId" + i];
					ret.report.additionalOrders[i].id = (string)customProperties["addOrderId" + i];
					ret.report.additionalOrders[i].dateOfService = (string)customProperties["addOrderDOS" + i];
					ret.report.additionalOrders[i].description = (string)customProperties["addOrderDesc" + i];
					ret.report.additionalOrders[i].enteredBy = (string)customProperties["addOrderEnteredBy" + i];
					ret.report.additionalOrders[i].entryLocation = (string)customProperties["addOrderEnteredLoc" + i];
					ret.report.additionalOrders[i].enteringOrganization = (string)customProperties["addOrderEnteredOrg" + i];
					ret.report.additionalOrders[i].assignedPoc = (string)customProperties["addOrderAssignedPOC" + i];
					ret.report.additionalOrders[i].assignedBuilding = (string)customProperties["addOrderAssignedBuilding" + i];
					ret.report.additionalOrders[i].assignedFloor = (string)customProperties["addOrderAssignedFloor" + i];
					ret.report.additionalOrders[i].assignedRoom = (string)customProperties["addOrderAssignedRoom" + i];
					ret.report.additionalOrders[i].assignedBed = (string)customProperties["addOrderAssignedBed" + i];
					ret.report.additionalOrders[i].assignedLocDesc = (string)customProperties["addOrderAssignedLocDesc" + i];
					ret.report.additionalOrders[i].admitDate = (string)customProperties["addOrderAdmitDate" + i];
					ret.report.additionalOrders[i].dischargeDate = (string)customProperties["addOrderDischargeDate" + i];
					ret.report.additionalOrders[i].accountNumber = (string)customProperties["addOrderAccountNumber" + i];
					ret.report.additionalOrders[i].creationDate = (string)customProperties["addOrderCreationDate" + i];
					ret.report.additionalOrders[i].encounterId = (string)customProperties["addOrderEncounterId" + i];
					ret.report.additionalOrders[i].tag = (string)customProperties["addOrderTag" + i];
				}
			}

			return ret;
		}
		
		/// <summary>
		/// Whitespace-only text counts as non-empty.
		/// </summary>
		private bool isEmpty(string text)
		{
			return (text == null || text == "");
		}

		/// <summary>
		/// Valid means patient MRN, dictating physician id and worktype name are all non-empty;
		/// nothing else is checked. Reads through Report, so a missing report throws
		/// ApplicationException and a null nested object throws NullReferenceException.
		/// </summary>
		public bool IsValid()
		{
			if (isEmpty(this.Report.patient.mrn))
				return false;
			if (isEmpty(this.Report.dictating.id))
				return false;
			if (isEmpty(this.Report.reportWorktype.name))
				return false;

			return true;
		}

		public bool Delete()
		{
			return true;
		}
		#endregion
        #region IPersistableByFile
        public void SaveToPersistence(string filename)
        {
        }

        public void LoadFromPersistence(string filename)
        {
        }
        #endregion
		#region ICloneable Members

		public object Clone()
		{
            return null;
		}
		
		public Report CloneReport()
		{
			// CloneEntity supplies the top-level copy; each nested object listed below is then
			// replaced by a copy made through its Super wrapper, so the clone shares none of those
			// objects with this report. routingSlips must not be null here.
			Report ret = (Report) EntityUtil.CloneEntity(this.report); 

			// clone all objects contained within report
			ret.dictating = new SuperPhysician(this.report.dictating).ClonePhysician();
			ret.order = new SuperOrder(this.report.order).CloneOrder();
			ret.patient = new SuperPatient(this.report.patient).ClonePatient();
			ret.reportWorktype = new SuperReportWorktype(this.report.reportWorktype).CloneReportWorktype();
			ret.routingSlips = new RoutingSlip[this.report.routingSlips.Length];
			int i = 0;
			foreach (RoutingSlip routingSlip in this.report.routingSlips)
			{
				ret.routingSlips[i] = new SuperRoutingSlip(routingSlip).CloneRoutingSlip();
				i++;
			}
			ret.transcriptionist = new SuperTranscriptionist(this.report.transcriptionist).CloneTranscriptionist();
			ret.voice = new SuperVoice(this.report.voice).CloneVoice();

			return ret;
		}

		public static Report CloneReport(Report report)
		{
			// Copies the value members one by one, then clones the nested objects. routingSlips is
			// the only nested member guarded against null; when it is null, the clone's
			// routingSlips keeps a new Report's initial value.
			Report ret = new Report();

			// copy all basic information
			ret.displayId = report.displayId;
			ret.documentType = report.documentType;
			ret.downloaded = report.downloaded;
			ret.firstReportInTrans = report.firstReportInTrans;
			ret.globalTelsarixTransId = report.globalTelsarixTransId;
			ret.globalTelsarixReportId = report.globalTelsarixReportId;
			ret.id = report.id;
			ret.lastModifiedDate = report.lastModifiedDate;
			ret.lastNoteDate = report.lastNoteDate;
			ret.reportCreationDate = report.reportCreationDate;
			ret.searchBeginCreationDate = report.searchBeginCreationDate;
			ret.searchBeginDateOfService = report.searchBeginDateOfService;
			ret.searchBeginLastModifiedDate = report.searchBeginLastModifiedDate;
			ret.searchEndCreationDate = report.searchEndCreationDate;
			ret.searchEndDateOfService = report.searchEndDateOfService;
			ret.searchEndLastModifiedDate = report.searchEndLastModifiedDate;
			ret.searchIncomplete = report.searchIncomplete;
			ret.searchRejected = report.searchRejected;
			ret.searchSigned = report.searchSigned;
			ret.searchUnsigned = report.searchUnsigned;
			ret.signDate = report.signDate;
			ret.signoffPhysicianId = report.signoffPhysicianId;
			ret.status = report.status;
			ret.tag = report.tag;
			ret.templateName = report.templateName;
			ret.transAccount = report.transAccount;
			ret.transId = report.transId;
			ret.transThreadCurrentReportId = report.transThreadCurrentReportId;
			ret.voiceId = report.voiceId;

			// clone all objects contained within report
			ret.dictating = new SuperPhysician(report.dictating).ClonePhysician();
			// These nested members go straight to their Super wrappers without a null check.
			ret.order = new SuperOrder(report.order).CloneOrder();
			ret.patient = new SuperPatient(report.patient).ClonePatient();
			ret.reportWorktype = new SuperReportWorktype(report.reportWorktype).CloneReportWorktype();
			if (report.routingSlips != null)
			{
				ret.routingSlips = new RoutingSlip[report.routingSlips.Length];
				int i = 0;
				foreach (RoutingSlip routingSlip in report.routingSlips)
				{
					ret.routingSlips[i] = new SuperRoutingSlip(routingSlip).CloneRoutingSlip();
					i++;
				}
			}
			ret.transcriptionist = 	new SuperTranscriptionist(report.transcriptionist).CloneTranscriptionist();
			ret.voice = new SuperVoice(report.voice).CloneVoice();

			return ret;
		}

		/// <summary>
		/// Build a copy of the current Report contained in this object
		/// </summary>
		/// <returns>a copy of the current Report object</returns>
		public ReportEx CloneReportEx()
		{
			// Follows CloneReport and also makes separate copies of signing and currentQAReviewer.
			ReportEx ret = (ReportEx) EntityUtil.CloneEntity(this.report); 

			// clone all objects contained within report
			ret.dictating = new SuperPhysician(this.report.dictating).ClonePhysician();
			ret.signing = new SuperPhysician(this.report.signing).ClonePhysician();
			ret.order = new SuperOrder(this.report.order).CloneOrder();
			ret.patient = new SuperPatient(this.report.patient).ClonePatient();
			ret.reportWorktype = new SuperReportWorktype(this.report.reportWorktype).CloneReportWorktype();
			ret.routingSlips = new RoutingSlip[this.report.routingSlips.Length];
			int i = 0;
			foreach (RoutingSlip routingSlip in this.report.routingSlips)
			{
				ret.routingSlips[i] = new SuperRoutingSlip(routingSlip).CloneRoutingSlip();
				i++;
			}
			ret.transcriptionist = new SuperTranscriptionist(this.report.transcriptionist).CloneTranscriptionist();
			ret.voice = new SuperVoice(this.report.voice).CloneVoice();

			ret.currentQAReviewer = new SuperQAReviewer(this.ReportEx.currentQAReviewer).CloneQAReviewer();
			return ret;
		}

		public static ReportEx CloneReportEx(ReportEx report)
		{
			// Static counterpart of CloneReportEx for any ReportEx; unlike CloneReport(Report), it
			// also deep-copies additionalOrders, guarded against null like routingSlips.
			ReportEx ret = new ReportEx();

			// copy all basic information
			ret.displayId = report.displayId;
			ret.documentType = report.documentType;
			ret.downloaded = report.downloaded;
			ret.firstReportInTrans = report.firstReportInTrans;
			ret.globalTelsarixTransId = report.globalTelsarixTransId;
			ret.id = report.id;
			ret.globalTelsarixReportId = report.globalTelsarixReportId;
			ret.lastModifiedDate = report.lastModifiedDate;
			ret.lastNoteDate = report.lastNoteDate;
			ret.reportCreationDate = report.reportCreationDate;
			ret.searchBeginCreationDate = report.searchBeginCreationDate;
			ret.searchBeginDateOfService = report.searchBeginDateOfService;
			ret.searchBeginLastModifiedDate = report.searchBeginLastModifiedDate;
			ret.searchEndCreationDate = report.searchEndCreationDate;
			ret.searchEndDateOfService = report.searchEndDateOfService;
			ret.searchEndLastModifiedDate = report.searchEndLastModifiedDate;
			ret.searchIncomplete = report.searchIncomplete;
			ret.searchRejected = report.searchRejected;
			ret.searchSigned = report.searchSigned;
			ret.searchUnsigned = report.searchUnsigned;
			ret.signDate = report.signDate;
			ret.signoffPhysicianId = report.signoffPhysicianId;
			ret.status = report.status;
			ret.tag = report.tag;
			ret.templateName = report.templateName;
			ret.transAccount = report.transAccount;
			ret.transId = report.transId;
			ret.transThreadCurrentReportId = report.transThreadCurrentReportId;
			ret.voiceId = report.voiceId;

			// clone all objects contained within report
			ret.dictating = new SuperPhysician(report.dictating).ClonePhysician();
			ret.signing = new SuperPhysician(report.signing).ClonePhysician();
			ret.order = new SuperOrder(report.order).CloneOrder();
			ret.patient = new SuperPatient(report.patient).ClonePatient();
			ret.reportWorktype = new SuperReportWorktype(report.reportWorktype).CloneReportWorktype();
			if (report.routingSlips != null)
			{
				ret.routingSlips = new RoutingSlip[report.routingSlips.Length];
				int i = 0;
				foreach (RoutingSlip routingSlip in report.routingSlips)
				{
					ret.routingSlips[i] = new SuperRoutingSlip(routingSlip).CloneRoutingSlip();
					i++;
				}
			}
			if (report.additionalOrders != null)
			{
				ret.additionalOrders = new Order[report.additionalOrders.Length];
				int i = 0;
				foreach (Order additionalOrder in report.additionalOrders)
				{
					ret.additionalOrders[i] = new SuperOrder(additionalOrder).CloneOrder();
					i++;
				}
			}
			ret.transcriptionist = new SuperTranscriptionist(report.transcriptionist).CloneTranscriptionist();
			ret.voice = new SuperVoice(report.voice).CloneVoice();

			ret.currentQAReviewer = new SuperQAReviewer (report.currentQAReviewer).CloneQAReviewer ();

			return ret;
		}


		#endregion

		#region SuperVoice methods/properties

		
		public SuperVoice AttachedSuperVoice
		{
			get { return attachedSuperVoice; }
		}

		#endregion

		#region staic local report helpers
		/// <summary>
		/// Save the supplied SuperReport to a file based on the specified path
		/// </summary>
		/// <param name="sr">SuperReport to save</param>
		/// <param name="pathName">pathname to use</param>
		public static void Save(SuperReport sr, string pathName)
		{
			// get the file name without and save with the appropriate extensions
			string ret = pathName;
	
			// Remove the extension before clipping. Since not all is stored in the extension field
			// of the Report.
			if (pathName.LastIndexOf(".") != -1)
			{
				// Everything from the last '.' on is cut off, e.g. "report.v2.doc" becomes
				// "report.v2"; a path without a dot is kept whole.
				ret = pathName.Remove(pathName.LastIndexOf("."));
			}

			ret = IxneLia.SharedCode2.FileUtil.GetFileName(ret);
            // Files always go under CommonApplicationData\IxneLia\LocalReports, whatever folder
            // pathName pointed at. Only the name part is kept.
            string localFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\");
			ret = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + ret);
			
			// The folder is created on demand before writing, so the first Save works even before
			// the folder exists; Load does not create it.
			if (!IxneLia.SharedCode2.FileUtil.FolderExists(localFolderPath))
			{
				Directory.CreateDirectory(localFolderPath);
			}
			
			// serialize the object data to the specified filename
			XMLSerializer<SuperReport>.Save(sr, ret + ".report");
		}

		/// <summary>
		/// Loads a report from XML given the path name.
		/// </summary>
		/// <param name="pathName">Path name to use</param>
		/// <returns>Instance of SuperReport</returns>
		public static SuperReport Load(string pathName)
		{
			// Derives the path exactly as Save does, so Load(p) reads the file that Save(sr, p)
			// wrote for the same p, with any extension on p replaced by .report.
			string ret = pathName;
	
			// Remove the extension before clipping. Since not all is stored in the extension field
			// of the Report.
			if (pathName.LastIndexOf(".") != -1)
			{
				ret = pathName.Remove(pathName.LastIndexOf("."));
			}
		
			ret = IxneLia.SharedCode2.FileUtil.GetFileName(ret);
			ret = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxneLia\\LocalReports\\" + ret);
							
			// deserialize the file data and return the new instance
			return IxneLia.SharedCodeCS.Util.XMLSerializer<SuperReport>.Load(ret + ".report");			
		}

		#endregion
	}
}
