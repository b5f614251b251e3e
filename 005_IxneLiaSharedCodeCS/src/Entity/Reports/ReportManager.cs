/*
 * Holds the report state of the client: the local report store, the submitter that shares it, the
 * rejected-report view and the QA views. It also hands out request handlers for report, patient,
 * order, physician and worktype calls. Initialize must run first, since it picks the report
 * directory and creates the detailed log; Start then starts the submitter, and Destroy closes
 * documents, stops the submitter and clears Word. Grind takes a download batch, stamps each
 * rejected and QA report with the user's relationships and id, builds temporary views and
 * reconciles the long-lived view objects with them. The partial grinds redo only the QA side: they
 * swap in one freshly fetched list and reuse the other list kept from the last grind. The factory
 * methods only fill in handler fields; the caller runs each handler.
 */
using System;
using System.Collections;
using System.IO;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Owns the local reports, their submitter and the report views (rejected reports and the QA
	/// work flow). It rebuilds the views on each grind and creates unstarted request handlers for
	/// the report, patient, order, physician and worktype service calls.
	/// </summary>
	public class ReportManager : Manager
	{
		/// <summary>
		/// Off by default. Initialize sets it from the Logging/ReportManagerEnabled setting, and
		/// LogDetailed writes nothing while it is false.
		/// </summary>
		private bool loggingEnabled = false;

		/// <summary>
		/// Read by Grind, GrindQA and several factories for user relationships and accounts. It has
		/// no setter here, so code in the assembly must assign it before a grind, or Grind throws.
		/// </summary>
		internal TransAccountManager transAccountManager;
		/// <summary>
		/// Kept in step with LocalReports only through the WordController property; if this field
		/// is assigned directly, LocalReports never sees the change.
		/// </summary>
		internal WordController2.WordController2 wordController = null;

		/// <summary>
		/// One instance, shared with the submitter through the constructor and handed to each
		/// create-local-report handler, so all of them work on the same set of reports.
		/// </summary>
		internal LocalReports localReports = new LocalReports();
		internal ReportSubmitter reportSubmitter = new ReportSubmitter();

		// rejected reports
		private ReportView rejectedReportsView = new ReportView();
		/// <summary>
		/// Each grind fills its Views through BuildTempViews, then passes it with
		/// rejectedReportsView to DeltaViews.
		/// </summary>
		private DynamicReportViews dynamicViews = new DynamicReportViews();

		// QA work flow
		private ReportQAPoolView qaPoolView = new ReportQAPoolView();
		private ReportReviewerInboxView qaReviewerInboxView = new ReportReviewerInboxView();
		private ReportReviewerOutboxView qaReviewerOutboxView = new ReportReviewerOutboxView();
		private ReportMyReviewedReportsView qaReviewedReportsView = new ReportMyReviewedReportsView();
		private ReportQASubmissionsView qaMySubmissionsView = new ReportQASubmissionsView();
		private ReportQAManagementView qaManagementView = new ReportQAManagementView();
		private ReportByStatusReviewView qaByStatusReviewView = new ReportByStatusReviewView();
		private ReportByStatusReviewingView qaByStatusReviewingView = new ReportByStatusReviewingView();
		private ReportByStatusReviewedView qaByStatusReviewedView = new ReportByStatusReviewedView();
		/// <summary>
		/// Four separate dynamic view sets. BuildQATempViews fills their Views in the order
		/// general, inbox, outbox and management, and GrindQA passes them to QADeltaViews in that
		/// same order, so swapping two would send reports to the wrong views.
		/// </summary>
		private QADynamicReportViews qaDynamicViews = new QADynamicReportViews();
		private QADynamicReportViews qaInboxDynamicViews = new QADynamicReportViews();
		private QADynamicReportViews qaOutboxDynamicViews = new QADynamicReportViews();
		private QADynamicReportViews qaManagementDynamicViews = new QADynamicReportViews();

		// The QA views are built from both lists; a partial grind brings a new copy of one of them
		// and reuses the other from the last grind.
		internal KeyedList qaReports = new KeyedList();
		/// <summary>
		/// Starts empty, so a partial grind that runs before the first full grind builds the other
		/// side from an empty list.
		/// </summary>
		internal KeyedList qaManagementReports = new KeyedList();

		public ReportManager()
		{
			// The submitter and the manager must work on the same LocalReports instance. Nothing
			// here relinks the submitter if localReports is replaced later.
			reportSubmitter.localReports = localReports;
		}

		public bool LoggingEnabled
		{
			get { return loggingEnabled; }
			set { loggingEnabled = value; }
		}

		/// <summary>
		/// Null until Initialize creates it, so LogDetailed needs Initialize to have run before
		/// LoggingEnabled is turned on.
		/// </summary>
		public virtual LogFile DetailedLog { get; set; }

		public TransAccountManager TransAccountManager
		{
			get { return transAccountManager; }
		}

		/// <summary>
		/// Setting it also gives it to LocalReports, which opens and closes the documents.
		/// </summary>
		public WordController2.WordController2 WordController
		{
			get { return wordController; }
			set
			{
				wordController = value;
				// Setting null, as Destroy does, clears the controller in LocalReports too.
				localReports.WordController = value;
			}
		}

		public LocalReports LocalReports
		{
			get { return localReports; }
		}

		public ReportSubmitter ReportSubmitter
		{
			get { return reportSubmitter; }
		}

		public ReportView RejectedReportsView { get { return rejectedReportsView; } }
		public DynamicReportViews DynamicViews { get { return dynamicViews; } }
		public ReportQAPoolView QAPoolView { get { return qaPoolView; } }
		public ReportReviewerInboxView QAReviewerInboxView { get { return qaReviewerInboxView; } }
		public ReportReviewerOutboxView QAReviewerOutboxView { get { return qaReviewerOutboxView; } }
		public ReportMyReviewedReportsView QAReviewedReportsView { get { return qaReviewedReportsView; } }
		public ReportQASubmissionsView QAMySubmissionsView { get { return qaMySubmissionsView; } }
		public ReportQAManagementView QAManagementView { get { return qaManagementView; } }
		public ReportByStatusReviewView QAByStatusReviewView { get { return qaByStatusReviewView; } }
		public ReportByStatusReviewingView QAByStatusReviewingView { get { return qaByStatusReviewingView; } }
		public ReportByStatusReviewedView QAByStatusReviewedView { get { return qaByStatusReviewedView; } }
		public QADynamicReportViews QADynamicViews { get { return qaDynamicViews; } }
		public QADynamicReportViews QAInboxDynamicViews { get { return qaInboxDynamicViews; } }
		public QADynamicReportViews QAOutboxDynamicViews { get { return qaOutboxDynamicViews; } }
		public QADynamicReportViews QAManagementDynamicViews { get { return qaManagementDynamicViews; } }

		public override void Initialize()
		{
			base.Initialize();

			Log.logEvent("Initializing ReportManager");
			// Local reports are kept per user, under the application's local data folder, unless a
			// directory was given before.
			if (localReports.ReportDirectory == null)
			{
				// With an AppPathName of "Foo", this gives
				// <LocalApplicationData>\IxneLia\Foo\LocalReports. A directory that was set
				// earlier is left alone.
				localReports.ReportDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), @"IxneLia\" + IxneLiaApplication.AppPathName + @"\LocalReports");
			}
			// The detailed log goes to the machine-wide data folder, not the per-user one, under a
			// fixed TouchType\Logs path that does not depend on AppPathName.
			DetailedLog = new LogFile(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\TouchType\Logs\ReportManager.txt"));
			LoggingEnabled = Config.getBooleanSetting("Logging", "ReportManagerEnabled", false);
			if (loggingEnabled)
			{
				// The size cap is read only when logging is on. The setting's name gives its unit
				// as KB, and it defaults to 10000.
				DetailedLog.MaxSize = Config.getIntegerSetting("Logging", "ReportManagerMaxSizeKB", 10000);
			}
		}

		/// <summary>
		/// Starts the submitter, whose VoiceView must be set first.
		/// </summary>
		public override void Start()
		{
			reportSubmitter.Start();
		}

		/// <summary>
		/// Closes the documents still open, stops the submitter and lets go of Word.
		/// </summary>
		public override void Destroy()
		{
			base.Destroy();

			// LocalReports still holds the controller at this point; it is cleared only at the
			// end, after the documents are closed.
			localReports.Destroy();
			// Stop is called only on a running submitter, so Destroy also works when Start never
			// ran.
			if (reportSubmitter.State == States.Running)
			{
				reportSubmitter.Stop();
			}
			// Goes through the property, so LocalReports drops its reference as well.
			WordController = null;
		}

		public void LogDetailed(string message)
		{
			if (loggingEnabled)
			{
				DetailedLog.logEvent(message, LogFile.LogLevel.INFO);
			}
		}

		/// <summary>
		/// Gives each report the user's relationships and id, which its permission checks read.
		/// </summary>
		public void LinkReportsToRelationships(ArrayList superReports, SuperUserRelationships userRelationships, int userId)
		{
			// Changes the reports in place, and an empty list does nothing. Each item must be a
			// SuperReport, or the foreach cast throws InvalidCastException.
			foreach (SuperReport sr in superReports)
			{
				sr.userRelationships = userRelationships;
				sr.userId = userId;
			}
		}

		/// <summary>
		/// Rebuilds the rejected and QA views from a download. It throws if the account manager or
		/// the user id is unset.
		/// </summary>
		internal void Grind(DownloadBatch downloadBatch)
		{
			LogEntry logEntry = Log.createLogEntry("ReportManager Grind started...");
			// Both checks run before any report or view is touched, so a grind that throws leaves
			// every view as it was. A UserId of -1 counts as unset.
			if (TransAccountManager == null)
				throw new Exception("TransAccountManager property has not been set");
			if (Managers.UserId == -1)
				throw new Exception("Managers UserId property has not been set");

			// Linking happens before building, so the reports already carry the user's data when
			// they are placed in views.
			LinkReportsToRelationships(downloadBatch.RejectedReports.GetArrayList(), TransAccountManager.UserRelationships, Managers.UserId);
			ReportViewBuilder builder = new ReportViewBuilder();
			builder.BuildTempViews(downloadBatch.RejectedReports, DynamicViews.Views);
			// No code here replaces the view objects themselves, so references obtained through
			// the properties stay valid across grinds.
			builder.DeltaViews(RejectedReportsView, DynamicViews);

			// The QA side runs last, through the same GrindQA path that the partial grinds use.
			GrindQA(downloadBatch.QAReports, downloadBatch.QAManagementReports);
			// Reached only on success; an exception skips the flush of this log entry.
			logEntry.Flush("completed");
		}

		/// <summary>
		/// Re-applies the QA reports fetched again after a QA action.
		/// </summary>
		internal void GrindPartial(KeyedList qaReports)
		{
			Log.logEvent("Delta View:: Report Grind Partial.");
			// For example, after a QA action a new QA list arrives, and the management list stored
			// by the previous grind is reused unchanged.
			GrindQA(qaReports, this.qaManagementReports);
		}

		/// <summary>
		/// Re-applies the QA management reports fetched again after a rejection.
		/// </summary>
		internal void GrindPartialQAManagement(KeyedList qaManagementReports)
		{
			Log.logEvent("Delta View:: Report Grind Partial QA Management.");
			GrindQA(this.qaReports, qaManagementReports);
		}

		internal void GrindQA(KeyedList qaReports, KeyedList qaManagementReports)
		{
			// Both fields are replaced first, so the next partial grind reuses whichever list this
			// call received. When a partial grind passes the field itself, it is simply assigned
			// to itself.
			this.qaReports = qaReports;
			this.qaManagementReports = qaManagementReports;
			// The reused list is relinked too, which writes the same values again unless the
			// user's relationships or id have changed since.
			LinkReportsToRelationships(qaReports.GetArrayList(), TransAccountManager.UserRelationships, Managers.UserId);
			LinkReportsToRelationships(qaManagementReports.GetArrayList(), TransAccountManager.UserRelationships, Managers.UserId);

			ReportViewBuilder builder = new ReportViewBuilder();
			// The builder gets the account lists filtered by role (QA reviewer, transcriptionist,
			// QA management) plus the user id. The argument order must match the builder's
			// parameters.
			builder.BuildQATempViews(qaReports, qaManagementReports,
				QADynamicViews.Views, QAInboxDynamicViews.Views, QAOutboxDynamicViews.Views, QAManagementDynamicViews.Views,
				TransAccountManager.GetTransAccounts(RoleFilter.QAReviewer),
				TransAccountManager.GetTransAccounts(RoleFilter.Transcriptionist),
				TransAccountManager.GetTransAccounts(RoleFilter.QAManagement),
				Managers.UserId);
			// The nine fixed views come first, then the four dynamic sets in the order in which
			// they were filled above.
			builder.QADeltaViews(QAPoolView, QAReviewerInboxView, QAReviewerOutboxView, QAReviewedReportsView, QAMySubmissionsView,
				QAManagementView, QAByStatusReviewView, QAByStatusReviewingView, QAByStatusReviewedView,
				QADynamicViews, QAInboxDynamicViews, QAOutboxDynamicViews, QAManagementDynamicViews);
		}

		#region local reports
		/// <summary>
		/// The report comes from exactly one of documentFilename, templateFilename or the report's
		/// unsaved bytes. The callers' last flag has no setting in the handler to drive, so it is
		/// not used.
		/// </summary>
		public AsynchRequestHandlerCreateLocalReport CreateLocalReport(string documentFilename, string templateFilename, SuperReport superReport, SuperVoice superVoice, bool reviewChanges, bool replaceBookmarks, bool flag)
		{
			AsynchRequestHandlerCreateLocalReport handler = new AsynchRequestHandlerCreateLocalReport();
			handler.TransWrapper = TransWrapper;
			handler.DocumentFilename = documentFilename;
			handler.TemplateFilename = templateFilename;
			handler.SuperReport = superReport;
			handler.SuperVoice = superVoice;
			handler.ReviewChanges = reviewChanges;
			handler.ReplaceBookmarks = replaceBookmarks;
			handler.LocalReports = LocalReports;
			handler.wordController = WordController;
			// Looks up the account by the report's transAccount, so superReport and its Report
			// must be non-null even when the document comes from a file.
			handler.SuperTransAccount = TransAccountManager.GetTransAccount(superReport.Report.transAccount);
			return handler;
		}
		#endregion

		#region reports
		public AsynchRequestHandlerSearchReports SearchReports(ReportSearchCriteria reportSearchCriteria)
		{
			AsynchRequestHandlerSearchReports handler = new AsynchRequestHandlerSearchReports();
			handler.TransWrapper = TransWrapper;
			handler.reportSearchCriteria = reportSearchCriteria;
			// Handlers whose results are reports also get the user relationships, the user id and
			// this manager. GetReportInformationAndFile and GetReportFile get none of these.
			handler.UserRelationships = TransAccountManager.UserRelationships;
			handler.UserId = Managers.UserId;
			handler.ReportManager = this;
			return handler;
		}

		public AsynchRequestHandlerGetReportsByVoiceId GetReportsByVoiceId(string voiceId)
		{
			AsynchRequestHandlerGetReportsByVoiceId handler = new AsynchRequestHandlerGetReportsByVoiceId();
			handler.TransWrapper = TransWrapper;
			handler.voiceId = voiceId;
			handler.UserRelationships = TransAccountManager.UserRelationships;
			handler.UserId = Managers.UserId;
			handler.ReportManager = this;
			return handler;
		}

		public AsynchRequestHandlerGetReportInformation GetReportInformation(SuperReport superReport)
		{
			AsynchRequestHandlerGetReportInformation handler = new AsynchRequestHandlerGetReportInformation();
			handler.TransWrapper = TransWrapper;
			// Passes the report's ReportEx, not its Report.
			handler.report = superReport.ReportEx;
			handler.UserRelationships = TransAccountManager.UserRelationships;
			handler.UserId = Managers.UserId;
			handler.ReportManager = this;
			return handler;
		}

		public AsynchRequestHandlerGetReportInformationAndFile GetReportInformationAndFile(SuperReport superReport, int reportFormat)
		{
			AsynchRequestHandlerGetReportInformationAndFile handler = new AsynchRequestHandlerGetReportInformationAndFile();
			handler.TransWrapper = TransWrapper;
			handler.report = superReport.ReportEx;
			handler.reportFormat = reportFormat;
			return handler;
		}

		/// <summary>
		/// Needs no SuperReport, only the account code, the numeric id and the format, so a report
		/// can be fetched from its id alone.
		/// </summary>
		public AsynchRequestHandlerGetReportFile GetReportFile(string account, int reportId, int reportFormat)
		{
			AsynchRequestHandlerGetReportFile handler = new AsynchRequestHandlerGetReportFile();
			handler.TransWrapper = TransWrapper;
			handler.account = account;
			handler.reportId = reportId;
			handler.reportFormat = reportFormat;
			return handler;
		}

		public AsynchRequestHandlerGetReportRoutingSlips GetReportRoutingSlips(SuperReport superReport)
		{
			AsynchRequestHandlerGetReportRoutingSlips handler = new AsynchRequestHandlerGetReportRoutingSlips();
			handler.TransWrapper = TransWrapper;
			handler.superReport = superReport;
			return handler;
		}

		public AsynchRequestHandlerAddReportNote AddReportNote(SuperReport superReport, ReportNote reportNote, int privacyLevel)
		{
			AsynchRequestHandlerAddReportNote handler = new AsynchRequestHandlerAddReportNote();
			handler.TransWrapper = TransWrapper;
			handler.superReport = superReport;
			handler.reportNote = reportNote;
			handler.privacyLevel = privacyLevel;
			return handler;
		}

		public AsynchRequestHandlerDeleteReport DeleteReport(SuperReport superReport)
		{
			AsynchRequestHandlerDeleteReport handler = new AsynchRequestHandlerDeleteReport();
			handler.TransWrapper = TransWrapper;
			handler.superReport = superReport;
			return handler;
		}

		/// <summary>
		/// Uses neither TransAccountManager nor the user id.
		/// </summary>
		public AsynchRequestHandlerGetMyProductivity GetMyProductivity(ProductivitySearchCriteria productivitySearchCriteria)
		{
			AsynchRequestHandlerGetMyProductivity handler = new AsynchRequestHandlerGetMyProductivity();
			handler.TransWrapper = TransWrapper;
			handler.productivitySearchCriteria = productivitySearchCriteria;
			return handler;
		}
		#endregion

		#region patients
		/// <summary>
		/// Among the patient, order, physician and worktype factories below, only the two
		/// patient-report methods read TransAccountManager and the user id; the rest can be created
		/// before the account manager is set.
		/// </summary>
		public AsynchRequestHandlerCreatePatient CreatePatient(SuperPatient superPatient, bool autoGeneratePatientId)
		{
			AsynchRequestHandlerCreatePatient handler = new AsynchRequestHandlerCreatePatient();
			handler.TransWrapper = TransWrapper;
			handler.superPatient = superPatient;
			handler.autoGeneratePatientId = autoGeneratePatientId;
			return handler;
		}

		public AsynchRequestHandlerUpdatePatient UpdatePatient(SuperPatient superPatient)
		{
			AsynchRequestHandlerUpdatePatient handler = new AsynchRequestHandlerUpdatePatient();
			handler.TransWrapper = TransWrapper;
			handler.superPatient = superPatient;
			return handler;
		}

		public AsynchRequestHandlerGetPatient GetPatient(SuperPatient superPatient)
		{
			AsynchRequestHandlerGetPatient handler = new AsynchRequestHandlerGetPatient();
			handler.TransWrapper = TransWrapper;
			handler.superPatient = superPatient;
			return handler;
		}

		public AsynchRequestHandlerSearchPatients SearchPatients(PatientSearchCriteria patientSearchCriteria)
		{
			AsynchRequestHandlerSearchPatients handler = new AsynchRequestHandlerSearchPatients();
			handler.TransWrapper = TransWrapper;
			handler.patientSearchCriteria = patientSearchCriteria;
			return handler;
		}

		public AsynchRequestHandlerSearchPatientsWithReports SearchPatientsWithReports(PatientSearchCriteria patientSearchCriteria)
		{
			AsynchRequestHandlerSearchPatientsWithReports handler = new AsynchRequestHandlerSearchPatientsWithReports();
			handler.TransWrapper = TransWrapper;
			handler.patientSearchCriteria = patientSearchCriteria;
			return handler;
		}

		public AsynchRequestHandlerMergePatient MergePatient(string mergeFromMrn, string mergeToMrn, string transAccount)
		{
			AsynchRequestHandlerMergePatient handler = new AsynchRequestHandlerMergePatient();
			handler.TransWrapper = TransWrapper;
			handler.mergeFromMrn = mergeFromMrn;
			handler.mergeToMrn = mergeToMrn;
			handler.transAccount = transAccount;
			return handler;
		}

		public AsynchRequestHandlerGetPatientReports GetPatientReports(Patient[] patients)
		{
			AsynchRequestHandlerGetPatientReports handler = new AsynchRequestHandlerGetPatientReports();
			handler.TransWrapper = TransWrapper;
			handler.patients = patients;
			// Like the report searches, these handlers get the relationships, the user id and the
			// manager, because their results are reports.
			handler.UserRelationships = TransAccountManager.UserRelationships;
			handler.UserId = Managers.UserId;
			handler.ReportManager = this;
			return handler;
		}

		public AsynchRequestHandlerGetPatientReportsWithAllStatus GetPatientReportsWithAllStatus(Patient[] patients)
		{
			AsynchRequestHandlerGetPatientReportsWithAllStatus handler = new AsynchRequestHandlerGetPatientReportsWithAllStatus();
			handler.TransWrapper = TransWrapper;
			handler.patients = patients;
			handler.UserRelationships = TransAccountManager.UserRelationships;
			handler.UserId = Managers.UserId;
			handler.ReportManager = this;
			return handler;
		}

		public AsynchRequestHandlerGetRecentRefPhysiciansforPatient GetRecentRefPhysiciansforPatient(Patient patient)
		{
			AsynchRequestHandlerGetRecentRefPhysiciansforPatient handler = new AsynchRequestHandlerGetRecentRefPhysiciansforPatient();
			handler.TransWrapper = TransWrapper;
			handler.patient = patient;
			return handler;
		}
		#endregion

		#region orders
		public AsynchRequestHandlerSearchOrders SearchOrders(OrderSearchCriteria orderSearchCriteria)
		{
			AsynchRequestHandlerSearchOrders handler = new AsynchRequestHandlerSearchOrders();
			handler.TransWrapper = TransWrapper;
			handler.orderSearchCriteria = orderSearchCriteria;
			return handler;
		}

		public AsynchRequestHandlerCreateOrder CreateOrder(SuperOrder superOrder, ArrayList routingSlips)
		{
			AsynchRequestHandlerCreateOrder handler = new AsynchRequestHandlerCreateOrder();
			handler.TransWrapper = TransWrapper;
			handler.superOrder = superOrder;
			handler.routingSlips = routingSlips;
			return handler;
		}

		public AsynchRequestHandlerUpdateOrder UpdateOrder(SuperOrder superOrder, ArrayList routingSlips)
		{
			AsynchRequestHandlerUpdateOrder handler = new AsynchRequestHandlerUpdateOrder();
			handler.TransWrapper = TransWrapper;
			handler.superOrder = superOrder;
			handler.routingSlips = routingSlips;
			return handler;
		}

		public AsynchRequestHandlerGetOrder GetOrder(SuperOrder superOrder)
		{
			AsynchRequestHandlerGetOrder handler = new AsynchRequestHandlerGetOrder();
			handler.TransWrapper = TransWrapper;
			handler.superOrder = superOrder;
			return handler;
		}

		public AsynchRequestHandlerGetOrderAndOrderRoutingSlip GetOrderAndOrderRoutingSlips(SuperOrder superOrder)
		{
			AsynchRequestHandlerGetOrderAndOrderRoutingSlip handler = new AsynchRequestHandlerGetOrderAndOrderRoutingSlip();
			handler.TransWrapper = TransWrapper;
			handler.superOrder = superOrder;
			return handler;
		}

		public AsynchRequestHandlerGetOrderRoutingSlips GetOrderRoutingSlips(Order order)
		{
			AsynchRequestHandlerGetOrderRoutingSlips handler = new AsynchRequestHandlerGetOrderRoutingSlips();
			handler.TransWrapper = TransWrapper;
			handler.order = order;
			return handler;
		}
		#endregion

		#region physicians and worktypes
		public AsynchRequestHandlerSearchPhysicians SearchPhysicians(PhysicianSearchCriteria physicianSearchCriteria)
		{
			AsynchRequestHandlerSearchPhysicians handler = new AsynchRequestHandlerSearchPhysicians();
			handler.TransWrapper = TransWrapper;
			handler.physicianSearchCriteria = physicianSearchCriteria;
			return handler;
		}

		public AsynchRequestHandlerSearchReportWorktypes SearchReportWorktypes(ReportWorktypeSearchCriteria worktypeSearchCriteria)
		{
			AsynchRequestHandlerSearchReportWorktypes handler = new AsynchRequestHandlerSearchReportWorktypes();
			handler.TransWrapper = TransWrapper;
			handler.worktypeSearchCriteria = worktypeSearchCriteria;
			return handler;
		}
		#endregion
	}
}
