/*
 * Holds the client's voice state: the master voice list, the clipboard, the fixed and dynamic
 * views, the voice player and the local voice files. Action methods do not call the server
 * themselves. Each one builds an asynchronous request handler, gives it this manager's
 * TransWrapper and its inputs, and returns it unrun. Grind merges a DownloadBatch into the voice
 * list through VoiceGrinder, builds temporary views, applies the differences to the live views and
 * refreshes them, with update and refresh events around the work. Initialize sets up logging,
 * voice files and the player setting, Start requires LocalReports and starts the voice files, and
 * Destroy stops them and saves the player setting.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Web.Services.Protocols;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.VoicePlayer;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;
using SortField = IxneLia.SharedCodeCS.Entity.Voices.SortCriteria.SortFields;
using SortDirection = IxneLia.SharedCodeCS.Entity.Voices.SortCriteria.SortDirections;
using IxneLia.SharedCodeCS.Entity.Reports;
using System.Collections;
using IxneLia.SharedCodeCS.Managers;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceManager : Manager
	{
        /// <summary>
        /// Stays off until Initialize reads the Logging/VoiceManagerEnabled setting. While it is
        /// off, LogDetailed writes nothing.
        /// </summary>
        private bool loggingEnabled = false;
        internal VoiceThresholdUpdater voiceThresholdUpdater = new VoiceThresholdUpdater();
        
        internal TransAccountManager transAccountManager;
		
		/// <summary>
		/// Set by every Grind from its batch. GrindPartial reuses these rules because it builds its
		/// batch from modified voices alone.
		/// </summary>
		internal PreferredRule[] lastDownloadPreferredRules = null;
		
		/// <summary>
		/// Master list keyed by voice id. Grind gives it to VoiceGrinder, which adds and removes
		/// entries on it, and every view is built from it.
		/// </summary>
		internal KeyedList voices = new KeyedList();
		internal KeyedList clipboard = new KeyedList();

		/// <summary>
		/// Starts as creation date ascending. SortPool replaces it, and each Grind passes it to
		/// RefreshViews.
		/// </summary>
		private SortField poolSortField = SortField.CreationDate;
		private SortDirection poolSortDirection = SortDirection.Ascending;
		
		private VoicePlayer.VoicePlayer voicePlayer = new VoicePlayer.VoicePlayer();
		internal VoiceFiles voiceFiles = new VoiceFiles();
		
		private VoiceSelectedView selectedView = new VoiceSelectedView();
		private VoiceReservedView reservedView = new VoiceReservedView();
		private VoicePreferredView preferredView = new VoicePreferredView();
		private VoicePoolView poolView = new VoicePoolView();

        private int accountEnabledForPoolCount = 0;
        private VoiceAllView allView = new VoiceAllView();
		internal VoiceQAView qaView = new VoiceQAView();

        private DynamicVoiceViews dynamicViews = new DynamicVoiceViews();
		
		// dictation management information
		private VoiceDictationManagementView dictationManagementView = new VoiceDictationManagementView();
		
		// reports
		internal LocalReports localReports;
		
		// for differential grinds only
		internal System.DateTime revokedLastModified = System.DateTime.MinValue;
		/// <summary>
		/// Both dates are set from the grinder only on complete grinds and only when the grinder
		/// recorded a date above MinValue. Partial grinds never change them.
		/// </summary>
		internal System.DateTime modifiedLastModified = System.DateTime.MinValue;

        // filtering of the pool
        internal string physicianFilter = null;
        /// <summary>
        /// Hold the last arguments given to FilterPool. They are stored only after the builder's
        /// filter call returns.
        /// </summary>
        internal string accountFilter = null;

        public event ActionStartedEventHandler ActionStarted;
		public event ActionCancelledEventHandler ActionCancelled;
		public event ActionCompletedEventHandler ActionCompleted;
		public event UpdateVoicesStartedEventHandler UpdateVoicesStarted;
		public event UpdateVoicesCompletedEventHandler UpdateVoicesCompleted;
		public event RefreshViewsStartedEventHandler RefreshViewsStarted;
        public event RefreshViewsCompletedEventHandler RefreshViewsCompleted;

        internal ManagedTranscriptionists managedTranscriptionists = new ManagedTranscriptionists();

        /// <summary>
        /// Unlike the update and refresh raisers below, these three are public, so code outside the
        /// class can raise them. Each one checks for subscribers first, because invoking an event
        /// with no subscribers throws NullReferenceException.
        /// </summary>
        public void OnActionStarted(EventArgs e)
        {
            if (ActionStarted != null)
                ActionStarted(this, e);
        }
        public void OnActionCancelled(EventArgs e)
        {
            if (ActionCancelled != null)
                ActionCancelled(this, e);
        }
        public void OnActionCompleted(EventArgs e)
        {
            if (ActionCompleted != null)
                ActionCompleted(this, e);
        }
		protected virtual void OnUpdateVoicesStarted(EventArgs e)
		{
			if (UpdateVoicesStarted != null)
				UpdateVoicesStarted(this, e);
		}
		protected virtual void OnUpdateVoicesCompleted(EventArgs e)
		{
			if (UpdateVoicesCompleted != null)
				UpdateVoicesCompleted(this,e);
		}
		protected virtual void OnRefreshViewsStarted(EventArgs e)
		{
			if (RefreshViewsStarted != null)
				RefreshViewsStarted(this,e);
		}
		protected virtual void OnRefreshViewsCompleted(EventArgs e)
		{
			if (RefreshViewsCompleted != null)
				RefreshViewsCompleted(this,e);
		}

        public delegate void ActionStartedEventHandler(object sender, EventArgs e);
        public delegate void ActionCancelledEventHandler(object sender, EventArgs e);
        public delegate void ActionCompletedEventHandler(object sender, EventArgs e);
        public delegate void UpdateVoicesStartedEventHandler(object sender, EventArgs e);
        public delegate void UpdateVoicesCompletedEventHandler(object sender, EventArgs e);
        public delegate void RefreshViewsStartedEventHandler(object sender, EventArgs e);
        public delegate void RefreshViewsCompletedEventHandler(object sender, EventArgs e);
        
		// properties

		public bool LoggingEnabled
		{
			get { return loggingEnabled; }
            set { loggingEnabled = value; }
		}

        /// <summary>
        /// Created in Initialize. LogDetailed touches it only while logging is enabled.
        /// </summary>
        public virtual LogFile DetailedLog { get; set; }

		public PreferredRule[] LastDownloadPreferredRules {
			get { return lastDownloadPreferredRules; }
		}

		public TransAccountManager TransAccountManager {
			get { return transAccountManager; }
		}

		public KeyedList Voices {
			get {
				return voices;
			}
		}

		public KeyedList Clipboard {
			get { return clipboard; }
		}

		public SortField PoolSortField {
			get { return poolSortField; }
		}

		public SortDirection PoolSortDirection {
			get { return poolSortDirection; }
		}

		// AutoSelect is a bit wierd from a design point of view.
		// Don't know of a good place to put it.  It isn't a configuration
		// item, instead the user can use a menu item to turn it on and off.
		private bool isAutoSelect = false;

		public bool IsAutoSelect {
			get { return isAutoSelect; }
			set { isAutoSelect = value; }
		}

		public VoicePlayer.VoicePlayer VoicePlayer
		{
			get { return voicePlayer; }
		}

		public VoiceFiles VoiceFiles
		{
			get { return voiceFiles; }
		}

		public VoiceSelectedView SelectedView
		{
			get { return selectedView; }
		}

		public VoiceReservedView ReservedView
		{
			get { return reservedView; }
		}

		public VoicePreferredView PreferredView
		{
			get { return preferredView; }
		}

		public VoicePoolView PoolView
		{
			get { return poolView; }
		}

        public int AccountEnabledForPoolCount
        {
            get { return accountEnabledForPoolCount; }
            set { accountEnabledForPoolCount = value; }
        }

        public VoiceAllView AllView
        {
            get { return allView; }
        }

        public VoiceQAView QAView {
			get { return qaView; }
		}

        public DynamicVoiceViews DynamicViews
        {
            get { return dynamicViews; }
        }
		
		public LocalReports LocalReports
		{
			get { return localReports; }
			set { localReports = value; }
		}
		
		public VoiceDictationManagementView DictationManagementView
		{
			get { return dictationManagementView; }
		}
		
		public DateTime RevokedLastModified {
			get { return revokedLastModified; }
		}

		public DateTime ModifiedLastModified {
			get { return modifiedLastModified; }
		}
		
		public ManagedTranscriptionists ManagedTranscriptionists
		{
			get { return managedTranscriptionists; }
		}
        
        public string PhysicianFilter
        {
            get { return physicianFilter; }
        }
        
        public string AccountFilter
        {
            get { return accountFilter; }
        }

		/// <summary>
		/// Builds and configures the handler and returns it without running it, as every action
		/// builder here does.
		/// </summary>
		public AsynchRequestHandlerComplete Complete(Voice[] voices) {
			AsynchRequestHandlerComplete handler = new AsynchRequestHandlerComplete();
			handler.TransWrapper = TransWrapper;
			
			handler.voices = voices;
			
			return handler;
		}

		public AsynchRequestHandlerSendQA SendQA(Voice[] voices)
		{
			AsynchRequestHandlerSendQA handler = new AsynchRequestHandlerSendQA();
			handler.TransWrapper = TransWrapper;
			handler.voices = voices;
			return handler;
		}

		public AsynchRequestHandlerSuspend Suspend(Voice[] voices) {
			AsynchRequestHandlerSuspend handler = new AsynchRequestHandlerSuspend();
			handler.TransWrapper = TransWrapper;
			
			handler.voices = voices;
			
			return handler;
		}

		/// <summary>
		/// The note and incompleteDestination are passed to the handler unchanged.
		/// </summary>
		public AsynchRequestHandlerIncomplete Incomplete(Voice[] voices, VoiceNote note, int incompleteDestination) {
			AsynchRequestHandlerIncomplete handler = new AsynchRequestHandlerIncomplete();
			handler.TransWrapper = TransWrapper;
			
			handler.voices = voices;
			handler.note = note;
			handler.incompleteDestination = incompleteDestination;
			
			return handler;
		}

		public AsynchRequestHandlerSelect Select(SuperVoice voice)
		{
			AsynchRequestHandlerSelect handler = new AsynchRequestHandlerSelect();
			handler.TransWrapper = TransWrapper;

			handler.voice = voice;
			return handler;
		}

		public AsynchRequestHandlerAutoSelect AutoSelect(int maxRetries) {
			AsynchRequestHandlerAutoSelect handler = new AsynchRequestHandlerAutoSelect();
			handler.TransWrapper = TransWrapper;
			
			// AutoSelectHandler requires real time information about all four views
			handler.SelectedView = SelectedView;
			handler.ReservedView = ReservedView;
			handler.PreferredView = PreferredView;
			handler.PoolView = PoolView;

			// The handler receives the live view objects, so the views it sees are the ones Grind
			// keeps updating.
			handler.MaxRetries = maxRetries;

			return handler;
		}

		public AsynchRequestHandlerReserve Reserve(Voice[] voices, int destinationId) {
			AsynchRequestHandlerReserve handler = new AsynchRequestHandlerReserve();
			handler.TransWrapper = TransWrapper;

			handler.voices = voices;
			handler.destinationId = destinationId;

			return handler;
		}

		/// <summary>
		/// Unlike the other action builders, this one also gives the handler this manager as vm,
		/// along with the SuperVoice wrappers and the new field values.
		/// </summary>
		public AsynchRequestHandlerUpdate Update(SuperVoice[] voices, string newVoiceWorkType, string newPhysicianId, string newPriority, string newMRN)
		{
			AsynchRequestHandlerUpdate handler = new AsynchRequestHandlerUpdate();
			handler.TransWrapper = TransWrapper;

            handler.vm = this;
			handler.superVoices = voices;
            handler.newVoiceWorkType = newVoiceWorkType;
            handler.newPhysicianId = newPhysicianId;
            handler.newPriority = newPriority;
            handler.newMRN = newMRN;
			return handler;
		}

		public AsynchRequestHandlerReturnToTelsarix ReturnToTelsarix(Voice[] voices)
		{
			AsynchRequestHandlerReturnToTelsarix handler = new AsynchRequestHandlerReturnToTelsarix();
			handler.TransWrapper = TransWrapper;

			handler.voices = voices;
			return handler;
		}

		public AsynchRequestHandlerReturnToPool ReturnToPool(Voice[] voices)
		{
			AsynchRequestHandlerReturnToPool handler = new AsynchRequestHandlerReturnToPool();
			handler.TransWrapper = TransWrapper;

			handler.voices = voices;
			return handler;
		}

		public AsynchRequestHandlerSearchVoices SearchVoices(bool includeCompleted, VoiceSearchCriteria voiceSearchCriteria)
		{
			AsynchRequestHandlerSearchVoices handler = new AsynchRequestHandlerSearchVoices();
			handler.TransWrapper = TransWrapper;

			handler.IncludeCompleted = includeCompleted;
			handler.VoiceSearchCriteria = voiceSearchCriteria;
			
			// The master list, user id and relationships are read when the handler is built, not
			// when it runs.
			handler.Voices = Voices;
			handler.UserId = Managers.UserId;
			handler.UserRelationships = Managers.TransAccountManager.UserRelationships;

			return handler;
		}

		/// <summary>
		/// Runs synchronously on the given view, unlike the request-handler builders around it.
		/// </summary>
		public System.Collections.ArrayList CalculateStatistics(VoiceView voiceView, IxneLia.SharedCodeCS.Entity.Voices.VoiceStatisticsBuilder.GroupBy groupBy) {
			VoiceStatisticsBuilder builder = new VoiceStatisticsBuilder();
			
			return builder.BuildStatistics(voiceView, groupBy);
		}

		/// <summary>
		/// The handler wraps the fetched Voice in a new SuperVoice. It does not add it to the
		/// master list.
		/// </summary>
		public AsynchRequestHandlerGetVoice GetVoice(int voiceId) {
			AsynchRequestHandlerGetVoice handler = new AsynchRequestHandlerGetVoice();
			handler.TransWrapper = TransWrapper;

			handler.voiceId = voiceId;

			return handler;
		}

		public AsynchRequestHandlerAddVoiceNote AddVoiceNote(Voice voice, VoiceNote note) {
			AsynchRequestHandlerAddVoiceNote handler = new AsynchRequestHandlerAddVoiceNote();
			handler.TransWrapper = TransWrapper;
			
			handler.voice = voice;
			handler.voiceNote = note;
			
			return handler;
		}

		public AsynchRequestHandlerGetNotesAndHistory GetNotesAndHistory(Voice voice) {
			AsynchRequestHandlerGetNotesAndHistory handler = new AsynchRequestHandlerGetNotesAndHistory();
			handler.TransWrapper = TransWrapper;
			
			handler.voice = voice;
			// As in SearchVoices, the user id and relationships are taken from Managers when the
			// handler is built.
			handler.UserId = Managers.UserId;
			handler.UserRelationships = Managers.TransAccountManager.UserRelationships;

			return handler;
		}

		/// <summary>
		/// Writes the player filename to Options/VoicePlayer. Destroy calls this as its last step.
		/// </summary>
		private void SaveToPersistence() {
			Config.SetSetting("Options", "VoicePlayer", VoicePlayer.PlayerFileName);
		}

		/// <summary>
		/// A missing or empty setting leaves the player as it is. Any exception is logged and
		/// swallowed, so Initialize still finishes.
		/// </summary>
		private void LoadFromPersistence() {
			try {
				string player = Config.getSetting("Options", "VoicePlayer");
				if (player != null && player.Length > 0) {
					VoicePlayer.SetPlayerFilename(player);
				}
			} catch (Exception ex) {
				Log.logEvent("Failed to load player setting from configuration file: " + ex.ToString());
			}
            
        }

		public override void Initialize() {
			base.Initialize();
			
			Log.logEvent("Initializing VoiceManager");
			
			// The voice file fetch handler downloads through this TransWrapper when a file is not
			// local, so it is set here before Start starts the voice files.
			voiceFiles.TransWrapper = TransWrapper;
            // The log file object is created whether or not logging is enabled. It lives under the
            // common application data folder.
            DetailedLog = new LogFile(Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), @"IxneLia\TouchType\Logs\VoiceManager.txt"));
            LoggingEnabled = Config.getBooleanSetting("Logging", "VoiceManagerEnabled", false);
            if (loggingEnabled)
            {
                    // The size comes from VoiceManagerMaxSizeKB, defaulting to 10000, and is read
                    // only when logging is on.
                    DetailedLog.MaxSize = Config.getIntegerSetting("Logging", "VoiceManagerMaxSizeKB", 10000);
            }
            LoadFromPersistence();
        }

		public override void Start() {
			// Start throws if LocalReports is still null, because the linking step below needs it.
			if (LocalReports == null) {
				throw new Exception("LocalReport must be set on VoiceManager");
			}

			voiceFiles.Start();

			// need to do a couple things before everything is running
			LinkSelectedToLocalReports(LocalReports);
		}

		public override void Destroy() {
			// Runs base teardown first, then stops the voice files, then saves the player setting.
			base.Destroy();

			voiceFiles.Stop();
			
			SaveToPersistence();
		}

		/// <summary>
		/// VoiceGrinder and UpdateVoices log through this method via Managers.VoiceManager.
		/// </summary>
		public void LogDetailed(string message)
		{
			if (loggingEnabled) {
                DetailedLog.logEvent(message, LogFile.LogLevel.INFO);
            }
		}

        public AsynchRequestHandlerGetDelayedStats GetDelayedStatistics(VoiceStatisticsBuilderDelayed.GroupBy groupBy)
        {
            AsynchRequestHandlerGetDelayedStats handler = new AsynchRequestHandlerGetDelayedStats();
            handler.TransWrapper = TransWrapper;
            handler.GroupBy = groupBy;
            return handler;
        }


        public AsynchRequestHandlerGetMTsThatCanTranscribe GetTranscriptionistsThatCanTranscribe(VoiceWorktype voiceWorktype)
        {
            AsynchRequestHandlerGetMTsThatCanTranscribe handler = new AsynchRequestHandlerGetMTsThatCanTranscribe();
            handler.TransWrapper = TransWrapper;
            handler.voiceWorktype = voiceWorktype;
            return handler;
        }

		/// <summary>
		/// Start calls this. For each local report whose voice id is in SelectedView, the report is
		/// attached to that SuperVoice. Reports for voices that are not selected are skipped.
		/// </summary>
		public void LinkSelectedToLocalReports(LocalReports localReports) {
			foreach (SuperReport superReport in localReports) {
				if (SelectedView.Contains(superReport.report.voice.voiceId)) {
					((SuperVoice)SelectedView[superReport.report.voice.voiceId]).AddLocalReport(superReport);
				}
			}
		}

		internal void GrindPartial(KeyedList modifiedVoices)
        {
            Log.logEvent("Delta View:: Grind Partial.");
			// Reuses the rules from the last Grind and passes completeGrind false, so the stored
			// last-modified dates are left unchanged.
			DownloadBatch downloadBatch = new DownloadBatch(); 
			downloadBatch.modifiedVoices = modifiedVoices;
			downloadBatch.preferredRules = LastDownloadPreferredRules;
			Grind(downloadBatch, false);
		}

		internal void Grind(DownloadBatch downloadBatch) {
			Grind(downloadBatch, true);
		}

		internal void Grind(DownloadBatch downloadBatch, bool completeGrind) {
            // Throw an exception if a depenedant objects is null
            LogEntry logEntry = Log.createLogEntry("VoiceManager Grind started...");
            Log.logEvent("Voice Manager Grind:: Check dependencies on external components.");
            // Both checks run before anything is changed. A UserId of -1 is rejected as unset.
            if (TransAccountManager == null)
                throw new Exception("TransAccountManager property has not been set");
            if (Managers.UserId == -1)
                throw new Exception("Managers UserId property has not been set");
				
			// The rules are stored before the update so a later GrindPartial can reuse them.
			Log.logEvent("Voice Manager Grind:: Seeting LastDownloadPreferredRules for Partial Grind.");
			// remember the earned rules for partial grinds
			lastDownloadPreferredRules = downloadBatch.PreferredRules;

            Log.logEvent("Voice Manager Grind:: Update Voices.");
            // (1) Update voices
            UpdateVoices(downloadBatch, TransAccountManager.UserRelationships, Managers.UserId, completeGrind);

            Log.logEvent("Voice Manager Grind:: Build Temp Views.");
            VoiceViewBuilder builder = new VoiceViewBuilder();
            KeyedList managersAndReviewers = TransAccountManager.GetTransAccounts(RoleFilter.Manager);
            KeyedList qaReviewers = TransAccountManager.GetTransAccounts(RoleFilter.QAReviewer);
            Log.logEvent("Voice Manager Grind:: QA Reviewer List count.");
            // Managers and QA reviewers are merged into one list keyed by account name. A reviewer
            // who is already in the list as a manager is not added again.
            if (qaReviewers.Count > 0)
            {
                foreach (SuperTransAccount reviewer in qaReviewers.Values)
                {
                    if (!managersAndReviewers.Contains(reviewer.TransAccount.name))
                    {
                        managersAndReviewers.Add(reviewer.TransAccount.name, reviewer);
                    }
                }
            }

            // Temporary views are built from the master list after UpdateVoices has changed it.
            builder.BuildTempViews(this.Voices, DynamicViews.Views, Managers.UserId, downloadBatch.preferredRules, managersAndReviewers, TransAccountManager.UserRelationships.Transcriptionist.voiceWorktypes);

            // DeltaViews runs before the try block. If it throws, neither refresh event is raised
            // and the log entry is not flushed.
            Log.logEvent("Voice Manager Grind:: Delta views.");
            // (2) Delta views
            builder.DeltaViews(SelectedView, ReservedView, PreferredView, PoolView, DynamicViews, DictationManagementView, QAView, AllView);

            // The finally block raises RefreshViewsCompleted even when the refresh throws, so
            // every RefreshViewsStarted is matched.
            try
            {
                Log.logEvent("Delta View:: Raise RefreshViewsStarted event.");
                // raise event to trigger the beginning of a lengthy refresh
                OnRefreshViewsStarted(EventArgs.Empty);

                Log.logEvent("Delta View:: Refresh Views.");
                // Set the other views so the builder can compare the differences between views
                builder.SelectedView = SelectedView;
                builder.ReservedView = ReservedView;
                builder.PreferredView = PreferredView;
                builder.PoolView = PoolView;
                builder.RefreshViews(poolSortField, poolSortDirection);
            }
            finally
            {
                // raise event to notify others there will be no more action
                OnRefreshViewsCompleted(EventArgs.Empty);
                logEntry.Flush("completed");
            }
        }

		internal void UpdateVoices(DownloadBatch downloadBatch, SuperUserRelationships userRelationships, int userId, bool completeGrind)
		{
			// A new grinder is made for each call, so its dates start at MinValue. Example: a
			// complete grind with no revoked voices leaves grinder.RevokedLastModified at
			// MinValue, so revokedLastModified keeps its old value.
			VoiceGrinder grinder = new VoiceGrinder();
			grinder.Voices = Voices;
			
			// The finally block raises UpdateVoicesCompleted even if the grinder throws, so
			// Started and Completed always come in pairs.
			try {
				// raise event to indicate beginning of long running process
				OnUpdateVoicesStarted(EventArgs.Empty);
				
				// update voices (long lasting action)
				grinder.UpdateVoices(downloadBatch, userRelationships, userId);
				
				// remember greatest revoked and modified last modified dates
				if (completeGrind && grinder.RevokedLastModified > DateTime.MinValue) {
					Managers.VoiceManager.LogDetailed("Changed RevokedLastModified " + revokedLastModified + " -> " + grinder.RevokedLastModified);
					revokedLastModified = grinder.RevokedLastModified;
				}
				if (completeGrind && grinder.ModifiedLastModified > DateTime.MinValue) {
					Managers.VoiceManager.LogDetailed("Changed ModifiedLastModified " + modifiedLastModified + " -> " + grinder.ModifiedLastModified);
					modifiedLastModified = grinder.ModifiedLastModified;
				}
			} finally {
				// raise event to indicate ending of long running process
				OnUpdateVoicesCompleted(EventArgs.Empty);
			}
		}

		/// <summary>
		/// The arguments shadow the fields of the same name; the stored pool sort used by later
		/// grinds is updated to match them.
		/// </summary>
		public void SortPool(SortField poolSortField, SortDirection poolSortDirection) {
            Log.logEvent("SortPool started");
            try
            {
                // raise event to trigger the beginning of a lengthy refresh
                OnRefreshViewsStarted(EventArgs.Empty);

                VoiceViewBuilder builder = new VoiceViewBuilder();
                builder.PoolView = PoolView;
                builder.SortPool(poolSortField, poolSortDirection);
                // The fields are set only after builder.SortPool returns, so a sort that throws
                // leaves the stored pool sort unchanged.
                this.poolSortField = poolSortField;
                this.poolSortDirection = poolSortDirection;
            }
            finally
            {
                // raise event to notify others there will be no more action
                OnRefreshViewsCompleted(EventArgs.Empty);
                Log.logEvent("SortPool completed");
            }
        }

        /// <summary>
        /// Follows the same pattern as SortPool: refresh events wrap the work, and the filter
        /// values are stored only after the builder's FilterPool call returns.
        /// </summary>
        public void FilterPool(string accountName, string physicianId)
        {
            Log.logEvent("FilterPool started");
            try
            {
                // raise event to trigger the beginning of a lengthy refresh
                OnRefreshViewsStarted(EventArgs.Empty);

                VoiceViewBuilder builder = new VoiceViewBuilder();
                builder.PoolView = PoolView;
                builder.FilterPool(accountName, physicianId);
                physicianFilter = physicianId;
                accountFilter = accountName;
            }
            finally
            {
                // raise event to notify others there will be no more action
                OnRefreshViewsCompleted(EventArgs.Empty);
                Log.logEvent("FilterPool completed");
            }
        }
    }
}
