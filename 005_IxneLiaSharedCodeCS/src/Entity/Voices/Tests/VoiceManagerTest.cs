/*
 * Tests the voice manager against the shared Managers setup. Most tests use mock download batches
 * from MockDownloadBatchTest, and some call the web service through an authenticated session.
 * SetUp resets four event flags, enables the account, voice and download managers, initializes
 * Managers and subscribes this fixture's handlers to the voice manager's update and refresh
 * events, so each test starts with fresh flags and an initialized manager. Action tests build an
 * asynchronous request handler from the voice manager, call DoCall and then assert on its Result.
 * Several tests destroy and re-initialize Managers to observe what survives a restart, and fixture
 * teardown destroys Managers once at the end.
 */
using System;
using System.IO;
using System.Collections;

using NUnit.Framework;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.UserInterface;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture]
	public class VoiceManagerTest : MockDownloadBatchTest
	{
        /// <summary>
        /// Each flag is set by the matching handler below when the voice manager raises that event,
        /// and SetUp clears it before every test, so a true value shows the event fired during the
        /// current test.
        /// </summary>
        private bool receivedUpdateVoicesStartedEvent;
        private bool receivedUpdateVoicesCompletedEvent;
        private bool receivedRefreshViewsStartedEvent;
        private bool receivedRefreshViewsCompletedEvent;

        /// <summary>
        /// Handlers are attached in SetUp and only record that the event arrived; sender and
        /// arguments are ignored.
        /// </summary>
        protected void UpdateVoicesStarted(object sender, EventArgs e)
        {
            this.receivedUpdateVoicesStartedEvent = true;
        }
        protected void UpdateVoicesCompleted(object sender, EventArgs e)
        {
            this.receivedUpdateVoicesCompletedEvent = true;
        }
        protected void RefreshViewsStarted(object sender, EventArgs e)
        {
            this.receivedRefreshViewsStartedEvent = true;
        }
        protected void RefreshViewsCompleted(object sender, EventArgs e)
        {
            this.receivedRefreshViewsCompletedEvent = true;
        }

        [Test]
        public void PersistenceOfPlayerFilename()
        {
            // A zero-length file is enough here, because the test only needs a player path that
            // exists on disk.
            String fakePlayer = Path.Combine(TemporaryDirectory, "FakePlayer.exe");
            FileUtil.MakeTestFile(fakePlayer, 0);

            // Make sure the config file is writable, cleared and set it to point at a fake
            File.SetAttributes(Config.GetFilename(), FileAttributes.Normal);

            // Clearing the setting first makes the later assertions independent of whatever an
            // earlier run left in the config file.
            Config.SetSetting("Options", "VoicePlayer", null);

            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.Initialize();

            // With no setting stored, the player starts with no filename and the config stays
            // empty.
            Assert.IsNull(Config.getSetting("Options", "VoicePlayer"));
            Assert.IsNull(Managers.VoiceManager.VoicePlayer.PlayerFileName);

            // An initialize and destroy cycle with no player configured must not write a value
            // into the config.
            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.Initialize();
            Managers.Destroy();

            Assert.IsNull(Config.getSetting("Options", "VoicePlayer"));

            // An existing path is kept across a full initialize and destroy cycle.
            Config.SetSetting("Options", "VoicePlayer", fakePlayer);

            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;
            Managers.Initialize();
            Managers.Destroy();

            Assert.AreEqual(fakePlayer, Config.getSetting("Options", "VoicePlayer"));

            // A path to a missing file is expected to be cleared from the config by the next
            // cycle, as the null assertion below checks.
            Config.SetSetting("Options", "VoicePlayer", "FILEDOESNOTEXIST");

            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;
            Managers.Initialize();
            Managers.Destroy();

            Assert.IsNull(Config.getSetting("Options", "VoicePlayer"));
            Config.SetSetting("Options", "VoicePlayer", null);
            Assert.IsNull(Config.getSetting("Options", "VoicePlayer"));

            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;
            Managers.Initialize();
            // Setting the filename during a session and then calling Destroy is expected to store
            // it, so the config holds fakePlayer afterwards.
            Managers.VoiceManager.VoicePlayer.SetPlayerFilename(fakePlayer);
            Managers.Destroy();

            Assert.AreEqual(fakePlayer, Config.getSetting("Options", "VoicePlayer"));
        }

        [Test]
        public void Initialization_VoiceFiles()
        {
            Assert.IsNotNull(Managers.VoiceManager.VoiceFiles);
            // The voice file store is expected to share the same TransWrapper instance as its
            // manager, not a copy.
            Assert.AreEqual(Managers.VoiceManager.transWrapper, Managers.VoiceManager.VoiceFiles.TransWrapper);
            Assert.IsTrue(Managers.VoiceManager.VoiceFiles.VoiceFileDirectory.Length > 0);
        }

        [Test]
        public void Start()
        {
            // Managers is rebuilt with the report manager enabled as well, because the next steps
            // read ReportManager.LocalReports.
            Managers.Destroy();
            Managers.TransAccountManagerEnabled = true;
            Managers.ReportManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;

            Managers.Initialize();
            // The voice manager is given the report manager's LocalReports before Start runs.
            Managers.VoiceManager.LocalReports = Managers.ReportManager.LocalReports;
            Managers.VoiceManager.Start();
            // After Start, the expired-file remover's directory cleaner is expected to be running.
            Assert.IsTrue(Managers.VoiceManager.VoiceFiles.ExpiredFilesRemover.DirectoryCleanerRunning, "DirectoryCleaner running");
        }

        [Test]
        public void LinkSelectedToLocalReports()
        {
            // Two reports are built, with voice ids 101 and 1000, and two selected voices are
            // built, with ids 101 and 1001. Only the pair sharing id 101 matches.
            LocalReports localReports = new LocalReports();
            SuperReport selectedSuperReports = new SuperReport();
            selectedSuperReports.report.globalTelsarixReportId = "201";
            selectedSuperReports.report.voice = new Voice();
            selectedSuperReports.report.voice.voiceId = "101";
            localReports.Add(selectedSuperReports);
            SuperReport irrelevantLocalSuperReports = new SuperReport();
            irrelevantLocalSuperReports.report.globalTelsarixReportId = "202";
            irrelevantLocalSuperReports.report.voice = new Voice();
            irrelevantLocalSuperReports.report.voice.voiceId = "1000";
            localReports.Add(irrelevantLocalSuperReports);

            VoiceManager vm = new VoiceManager();
            SuperVoice selectedSuperVoice = new SuperVoice();
            selectedSuperVoice.voice.voiceId = "101";
            // SelectedView is keyed by voiceId, and the lookup after linking uses that key.
            vm.SelectedView.Add(selectedSuperVoice.voice.voiceId, selectedSuperVoice);
            // Selected but irrelevant.
            SuperVoice irrelevantSuperVoice = new SuperVoice();
            irrelevantSuperVoice.voice.voiceId = "1001";
            vm.SelectedView.Add(irrelevantSuperVoice.voice.voiceId, irrelevantSuperVoice);

            vm.LinkSelectedToLocalReports(localReports);
            // Linking is expected to attach report 201 to voice 101 as the first entry of its
            // LocalSuperReports. Voice 1001 and report 202 have no partner.
            Assert.AreEqual(selectedSuperReports, ((SuperVoice)vm.SelectedView[selectedSuperVoice.voice.voiceId]).LocalSuperReports[0]);
        }

        [Test]
        public void Search_IncludeCompleteFalse()
        {
            VoiceSearchCriteria criteria = new VoiceSearchCriteria();
            // The search window runs from 120 days ago to 90 days ago, with each bound formatted
            // by DateUtil.MakeOracleDateString.
            criteria.receivedDateFrom = DateUtil.MakeOracleDateString(DateTime.Now.Subtract(new TimeSpan(120, 0, 0, 0, 0)));
            criteria.receivedDateTo = DateUtil.MakeOracleDateString(DateTime.Now.Subtract(new TimeSpan(90, 0, 0, 0, 0)));
            criteria.searchAvailable = true;
            criteria.searchNormalPriority = true;

            // The first argument sets whether completed voices are included, and it is false here.
            AsynchRequestHandlerSearchVoices asynchRequestHandler = Managers.VoiceManager.SearchVoices(false, criteria);
            asynchRequestHandler.DoCall();

            Assert.IsNotNull(asynchRequestHandler);
        }

        [Test]
        public void Search_IncludeCompleteTrue()
        {
            // This search goes to the server, so the test authenticates and grinds the primary
            // mock batch first.
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
            Managers.Grind(PrimaryMockDownloadBatch);

            VoiceSearchCriteria criteria = new VoiceSearchCriteria();
            DateTime startDate = DateTime.Now.Subtract(new TimeSpan(120, 0, 0, 0, 0));
            DateTime endDate = DateTime.Now.Subtract(new TimeSpan(60, 0, 0, 0, 0));
            // Unlike the previous test, the dates here use the short date format "d" of the
            // current culture, and the window runs from 120 to 60 days ago.
            criteria.receivedDateFrom = startDate.ToString("d");
            criteria.receivedDateTo = endDate.ToString("d");
            criteria.searchAvailable = true;
            criteria.searchNormalPriority = true;
            // The search is narrowed to a single transcription account.
            criteria.transAccount = "aamt";

            AsynchRequestHandlerSearchVoices asynchRequestHandler = Managers.VoiceManager.SearchVoices(true, criteria);
            asynchRequestHandler.DoCall();
            // Result is read right after DoCall, so the test expects the call to have finished by
            // then.
            Assert.IsNotNull(asynchRequestHandler.Result);
        }
        
        [Test]
        public void GetTranscriptionistsThatCanTranscribe()
        {
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
            VoiceWorktype worktype = new VoiceWorktype();
            // Only the worktype id is filled in, and it is the same id that submitVoice uses.
            worktype.id = "2043";

            AsynchRequestHandlerGetMTsThatCanTranscribe arh = Managers.VoiceManager.GetTranscriptionistsThatCanTranscribe(worktype);
            arh.DoCall();
            Assert.IsNotNull(arh.Result);
        }
        
        [Test]
        public void GetDelayedStatistics()
        {
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
            // Both grouping modes are called in turn on the live server, and each is expected to
            // return at least one statistics entry.
            AsynchRequestHandlerGetDelayedStats arh = Managers.VoiceManager.GetDelayedStatistics(VoiceStatisticsBuilderDelayed.GroupBy.None);
            arh.DoCall();
            Assert.IsTrue(arh.Result.Count > 0);

            arh = Managers.VoiceManager.GetDelayedStatistics(VoiceStatisticsBuilderDelayed.GroupBy.Worktype);
            arh.DoCall();
            Assert.IsTrue(arh.Result.Count > 0);
        }

        [Test]
        public void AddVoiceNote()
        {
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
            // A new voice is submitted first, so the note is attached to a voice that exists on
            // the server.
            Voice voice = submitVoice();
            VoiceNote voiceNote = new VoiceNote();
            voiceNote.noteText = "blah blah blah";

            AsynchRequestHandlerAddVoiceNote arh = Managers.VoiceManager.AddVoiceNote(voice, voiceNote);
            arh.DoCall();
        }

        [Test]
        public void GetVoice()
        {
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
            Voice voice = submitVoice();
            // GetVoice takes a numeric id, so the string voiceId returned by the submission is
            // converted with Convert.ToInt32.
            AsynchRequestHandlerGetVoice arh = Managers.VoiceManager.GetVoice(Convert.ToInt32(voice.voiceId));
            arh.DoCall();
            Assert.IsNotNull(arh.Result);
        }

        [Test]
        public void GetNotesAndHistory()
        {
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
            Managers.Grind(PrimaryMockDownloadBatch);

            Voice voice = submitVoice();
            // The submitted voice is stamped with the current time as its last modified date
            // before its notes and history are requested.
            voice.lastModifiedDate = DateUtil.MakeOracleDateString(DateTime.Now);

            Managers.DownloadManager.AutoDownloader.Start();

            AsynchRequestHandlerGetNotesAndHistory ah = Managers.VoiceManager.GetNotesAndHistory(voice);
            ah.DoCall();
            // A voice that has just been submitted is expected to already have at least one
            // history entry.
            Assert.IsTrue(ah.Result.voice.voiceHistory.Length != 0);

            // The auto downloader started above is stopped again at the end of the test.
            Managers.DownloadManager.AutoDownloader.Stop();
        }

        // Utility method
        private Voice submitVoice()
        {
            // Reads a sample dictation file from the TouchType2 test data folder and submits it
            // through the fixture's own TransWrapper under account "aamt". It returns the Voice
            // that submitVoice2 gives back, and several tests use it to get a real server-side
            // voice id.
            string dir = "";
            String testFile = "AAA 0022.SOLLATRA";
            byte[] file = null;

            dir = Path.Combine(TestDataDirectory, "TouchType2");

            String filename = Path.Combine(dir, testFile);
            file = FileUtil.ReadFile(filename);

            VoiceWorktype worktype = new VoiceWorktype();
            worktype.id = "2043";
            Physician phys = new Physician();
            phys.id = "2043";
            // The worktype and the physician both use id "2043", matching the worktype in
            // GetTranscriptionistsThatCanTranscribe.
            Voice voice = transWrapper.submitVoice2(file, "aamt", worktype, phys, "0", "01", "", "");

            return voice;
        }
        
        /// <summary>
        /// Auto-select is expected to throw DataException when no voice is in progress and the
        /// views give it nothing to pick.
        /// </summary>
        [Test, ExpectedException(typeof(DataException))]
        public void AutoSelect_Exception_NoVoiceToAutoselect()
        {
            Managers.DownloadManager.AutoDownloader.Start();

            SuperVoice inProgress = Managers.VoiceManager.SelectedView.GetInProgressVoice();
            if (inProgress != null)
            {
                // Setting status to 1 takes the voice out of progress, and the IsNull assertion
                // below confirms that GetInProgressVoice no longer finds it.
                inProgress.voice.status = 1;
            }
            Assert.IsNull(
                Managers.VoiceManager.SelectedView.GetInProgressVoice());

            // The handler is wired by hand to the manager's four views rather than created through
            // VoiceManager.AutoSelect. MaxRetries 0 allows a single attempt.
            AsynchRequestHandlerAutoSelect auto = new AsynchRequestHandlerAutoSelect();
            auto.MaxRetries = 0;
            auto.SelectedView = Managers.VoiceManager.SelectedView;
            auto.ReservedView = Managers.VoiceManager.ReservedView;
            auto.PreferredView = Managers.VoiceManager.PreferredView;
            auto.PoolView = Managers.VoiceManager.PoolView;
            auto.DoCall();

            Managers.Destroy();
        }
        
        [Test, ExpectedException(typeof(DataException))]
        public void AutoSelect_Exception_VoiceAlreadyInProgress()
        {
            Managers.DownloadManager.AutoDownloader.Start();
            // Grinding fills SelectedView, so element 0 exists and can be marked as in progress.
            Managers.Grind(PrimaryMockDownloadBatch);
            SuperVoice autoMock = (SuperVoice)Managers.VoiceManager.SelectedView[0];
            // Status 5 is the value that GetInProgressVoice treats as in progress, as
            // VoiceSelectedViewTest shows. Auto-select is therefore expected to throw
            // DataException even with 10 retries.
            autoMock.voice.status = 5;//mock in progress voice

            AsynchRequestHandlerAutoSelect auto = new AsynchRequestHandlerAutoSelect();
            auto.MaxRetries = 10;
            auto.SelectedView = Managers.VoiceManager.SelectedView;
            auto.ReservedView = Managers.VoiceManager.ReservedView;
            auto.PreferredView = Managers.VoiceManager.PreferredView;
            auto.PoolView = Managers.VoiceManager.PoolView;
            auto.DoCall();
            
            Managers.Destroy();
        }

        [Test]
        public void AutoSelect()
        {
            Managers.DownloadManager.AutoDownloader.Start();
            // This test runs against the live server as the manager user and grinds the real
            // download result rather than a mock batch.
            Managers.Authenticate(UserNameManager, PasswordManager);

            // An empty worktype array is passed to the download request.
            AsynchRequestHandlerDownload arhd = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
            arhd.DoCall();
            Managers.Grind(arhd.Result);

            SuperVoice leftover = Managers.VoiceManager.SelectedView.GetInProgressVoice();
            if (leftover != null)
            {
                // A voice left in progress by an earlier run is reserved with -1 so that the null
                // assertion below can hold before auto-select runs.
                Voice[] leftoverVoices = new Voice[1];
                leftoverVoices[0] = leftover.Voice;
                AsynchRequestHandlerReserve arhr = Managers.VoiceManager.Reserve(leftoverVoices, -1);
                arhr.DoCall();
            }

            Assert.IsNull(
                Managers.VoiceManager.SelectedView.GetInProgressVoice());

            AsynchRequestHandlerAutoSelect arha = Managers.VoiceManager.AutoSelect(10);
            arha.DoCall();
            VoiceRequestStatus vrsa = (VoiceRequestStatus)arha.Result[0];

            // The first entry in Result is a VoiceRequestStatus, and its status is compared with
            // that object's own SUCCESS value.
            Assert.AreEqual(vrsa.SUCCESS, vrsa.status);
            Assert.AreEqual(1, arha.Result.Count);//SelectedList contains only the newly selecte voice, and does not make the Autoselect think there is an in-progress voice
        }

        /// <summary>
        /// This test is in the Manual category. It repeats the AutoSelect flow and then calls
        /// auto-select a second time while the first voice is still selected.
        /// </summary>
        [Test, Category("Manual")]
        //This test might not pass during the first two minutes of any day because critical report
        //duration changes from day to day
        public void AutoSelect_OneSelectedOnServerOnly()
        {
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            AsynchRequestHandlerDownload arhd = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
            arhd.DoCall();
            Managers.Grind(arhd.Result);

            SuperVoice leftover = Managers.VoiceManager.SelectedView.GetInProgressVoice();
            if (leftover != null)
            {
                Voice[] leftoverVoices = new Voice[1];
                leftoverVoices[0] = leftover.Voice;
                AsynchRequestHandlerReserve arhr = Managers.VoiceManager.Reserve(leftoverVoices, -1);
                arhr.DoCall();
            }

            Assert.IsNull(
                Managers.VoiceManager.SelectedView.GetInProgressVoice());

            AsynchRequestHandlerAutoSelect arha = Managers.VoiceManager.AutoSelect(10);
            arha.DoCall();
            VoiceRequestStatus vrsa = (VoiceRequestStatus)arha.Result[0];

            Assert.AreEqual(vrsa.SUCCESS, vrsa.status);
            Assert.AreEqual(1, arha.Result.Count);

            // Run auto select again even though a voice has been returned by AutoSelect
            AsynchRequestHandlerAutoSelect arha2 = Managers.VoiceManager.AutoSelect(10);
            arha2.DoCall();
            // The second call is expected to return two statuses, and both must be SUCCESS.
            VoiceRequestStatus vrsa2a = (VoiceRequestStatus)arha2.Result[1];
            VoiceRequestStatus vrsa2 = (VoiceRequestStatus)arha2.Result[0];

            Assert.AreEqual(vrsa2a.SUCCESS, vrsa2a.status);
            Assert.AreEqual(vrsa2.SUCCESS, vrsa2.status);
            Assert.AreEqual(2, arha2.Result.Count);
        }

        [Test]
        public void BuildCandidateList()
        {
            // The fixed user id and the primary mock batch decide which voices land in each view,
            // and both expected counts below depend on them.
            Managers.userId = 2319;
            Managers.Grind(PrimaryMockDownloadBatch);
            AsynchRequestHandlerAutoSelect auto = new AsynchRequestHandlerAutoSelect();
            ArrayList candidateList = auto.BuildCandidateList(Managers.VoiceManager.SelectedView, Managers.VoiceManager.ReservedView, Managers.VoiceManager.PreferredView, Managers.VoiceManager.PoolView);
            // With nothing altered, the four views give 915 candidates, and the first candidate is
            // the first voice of ReservedView.
            Assert.AreEqual(915, candidateList.Count); //One is the critical report
            Assert.AreEqual(Managers.VoiceManager.ReservedView[0], (SuperVoice)candidateList[0]);//first one passed crit test

            //Set up special conditions whereby one voice won't be a candidate
            ((SuperVoice)Managers.VoiceManager.PoolView[0]).Hidden = true;//not a candidate
            ((SuperVoice)Managers.VoiceManager.PoolView[1]).Voice.incompleted = true;//not a candidate
            ((SuperVoice)Managers.VoiceManager.PoolView[2]).Voice.incompleted = true;//not a candidate
            candidateList = auto.BuildCandidateList(Managers.VoiceManager.SelectedView, Managers.VoiceManager.ReservedView, Managers.VoiceManager.PreferredView, Managers.VoiceManager.PoolView);
            Assert.AreEqual(912, candidateList.Count); //One is critical report
        }

        [Test]
        public void AllActions()
        {
            //Note, this doesn't test AsynchRequestHandlerReserveCritical
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // A single voice with id "01" is wrapped three ways: as a SuperVoice array, as a Voice
            // array, and as a new SuperVoice for Select. These match the argument types of the
            // different actions.
            Voice voice = new Voice();
            voice.voiceId = "01";
            SuperVoice[] superVoices = new SuperVoice[1];
            superVoices[0] = new SuperVoice(voice);
            Voice[] voices = new Voice[1];
            voices[0] = voice;

            Managers.Grind(PrimaryMockDownloadBatch);
            // The actions run in order on the same voice: select, update, complete, reserve, mark
            // incomplete, suspend, return to pool and return to Telsarix. Each one is expected to
            // give a non-null result.
            AsynchRequestHandlerSelect arhl = Managers.VoiceManager.Select(new SuperVoice(voice));
            arhl.DoCall();			
            Assert.IsNotNull(arhl.Result);

            AsynchRequestHandlerUpdate arhu = Managers.VoiceManager.Update(superVoices, "", "", "", "");
            arhu.DoCall();			
            Assert.IsNotNull(arhu.Result);

            AsynchRequestHandlerComplete arhc = Managers.VoiceManager.Complete(voices);
            arhc.DoCall();			
            Assert.IsNotNull(arhc.Result);

            AsynchRequestHandlerReserve arhr = Managers.VoiceManager.Reserve(voices, 1);
            arhr.DoCall();			
            Assert.IsNotNull(arhc.Result);

            AsynchRequestHandlerIncomplete arhn = Managers.VoiceManager.Incomplete(voices, new VoiceNote(), 1);
            arhn.DoCall();
            Assert.IsNotNull(arhn.Result);

            AsynchRequestHandlerSuspend arhs = Managers.VoiceManager.Suspend(voices);
            arhs.DoCall();			
            Assert.IsNotNull(arhs.Result);

            AsynchRequestHandlerReturnToPool arhp = Managers.VoiceManager.ReturnToPool(voices);
            arhp.DoCall();			
            Assert.IsNotNull(arhp.Result);

            AsynchRequestHandlerReturnToTelsarix arhm = Managers.VoiceManager.ReturnToTelsarix(voices);
            arhm.DoCall();			
            Assert.IsNotNull(arhm.Result);
        }
#region BEG GRIND TESTS
        //BEGIN GRIND TESTS
        [Test]
        public void Grind()
        {
            // The update batch is ground on top of the primary batch. The test passes if neither
            // grind throws.
            Managers.VoiceManager.Grind(this.PrimaryMockDownloadBatch);
            Managers.VoiceManager.Grind(this.UpdateMockDownloadBatch);
        }

        [Test]
        public void Grind_ModifiedOnly()
        {
            // Run a standard grind
            Managers.Grind(this.PrimaryMockDownloadBatch);

            // Now re-grind out the same batch of modified voices. It should have no effect
            Managers.VoiceManager.GrindPartial(this.PrimaryMockDownloadBatch.ModifiedVoices);
        }

        [Test]
        public void GrindAndPartialGrind()
        {
            // Managers is rebuilt without the report manager, and user id 2319 is set before
            // grinding, which gives 876 preferred voices and 64 pool voices.
            Managers.Destroy();
            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;
            Managers.Initialize();
            Managers.userId = 2319;
            Managers.Grind(this.PrimaryMockDownloadBatch);

            VoicePreferredView preferredView = Managers.VoiceManager.PreferredView;
            VoicePoolView poolView = Managers.VoiceManager.PoolView;

            Assert.AreEqual(876, Managers.VoiceManager.PreferredView.Count);
            Assert.AreEqual(64, Managers.VoiceManager.PoolView.Count);

            // A partial grind of an empty KeyedList must leave both view counts unchanged.
            Managers.VoiceManager.GrindPartial(new KeyedList());

            Assert.AreEqual(876, Managers.VoiceManager.PreferredView.Count);
            Assert.AreEqual(64, Managers.VoiceManager.PoolView.Count);
        }
        #endregion

        [Test]
        public void Grind_Events()
        {
            // These flags start false only because SetUp clears them before each test.
            Assert.IsFalse(this.receivedUpdateVoicesStartedEvent);
            Assert.IsFalse(this.receivedUpdateVoicesCompletedEvent);
            Assert.IsFalse(this.receivedRefreshViewsStartedEvent);
            Assert.IsFalse(this.receivedRefreshViewsCompletedEvent);
            // A full grind is expected to raise both the update events and the refresh events.
            Managers.VoiceManager.Grind(this.PrimaryMockDownloadBatch);
            Assert.IsTrue(this.receivedUpdateVoicesStartedEvent);
            Assert.IsTrue(this.receivedUpdateVoicesCompletedEvent);
            Assert.IsTrue(this.receivedRefreshViewsStartedEvent);
            Assert.IsTrue(this.receivedRefreshViewsCompletedEvent);
        }

        [Test]
        public void Sort_Events()
        {
            Assert.IsFalse(this.receivedRefreshViewsStartedEvent);
            Assert.IsFalse(this.receivedRefreshViewsCompletedEvent);
            // Sorting the pool refreshes the views without updating voices, so only the two
            // refresh flags are checked.
            Managers.VoiceManager.SortPool(SortCriteria.SortFields.DictatingName, SortCriteria.SortDirections.Ascending);
            Assert.IsTrue(this.receivedRefreshViewsStartedEvent);
            Assert.IsTrue(this.receivedRefreshViewsCompletedEvent);
        }

        [Test]
        public void Filter_Events()
        {
            Assert.IsFalse(this.receivedRefreshViewsStartedEvent);
            Assert.IsFalse(this.receivedRefreshViewsCompletedEvent);
            // Both filters start null and become empty strings after FilterPool(""), so a null
            // value means no filter has been set yet.
            Assert.IsNull(Managers.VoiceManager.PhysicianFilter);
            Assert.IsNull(Managers.VoiceManager.AccountFilter);
            Managers.VoiceManager.FilterPool("", "");
            Assert.AreEqual("", Managers.VoiceManager.PhysicianFilter);
            Assert.AreEqual("", Managers.VoiceManager.AccountFilter);
            Assert.IsTrue(this.receivedRefreshViewsStartedEvent);
            Assert.IsTrue(this.receivedRefreshViewsCompletedEvent);
        }

        /// <summary>
        /// This TransWrapper is separate from the voice manager's own and is used only by
        /// submitVoice.
        /// </summary>
        TransWrapper transWrapper = new TransWrapper();

        [SetUp]
        public override void SetUp()
        {
            // The base SetUp runs first, the flags are cleared next, and base.TestFixtureSetUp
            // runs before Managers is initialized.
            base.SetUp();
            this.receivedUpdateVoicesStartedEvent = false;
            this.receivedUpdateVoicesCompletedEvent = false;
            this.receivedRefreshViewsStartedEvent = false;
            this.receivedRefreshViewsCompletedEvent = false;
            base.TestFixtureSetUp();
            Managers.TransAccountManagerEnabled = true;
            Managers.VoiceManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;
            Managers.Initialize();

            // Handlers are attached after Initialize, so they subscribe to the VoiceManager that
            // this test's Initialize set up.
            Managers.VoiceManager.UpdateVoicesStarted += new VoiceManager.UpdateVoicesStartedEventHandler(UpdateVoicesStarted);
            Managers.VoiceManager.UpdateVoicesCompleted += new VoiceManager.UpdateVoicesCompletedEventHandler(UpdateVoicesCompleted);
            Managers.VoiceManager.RefreshViewsStarted += new VoiceManager.RefreshViewsStartedEventHandler(RefreshViewsStarted);
            Managers.VoiceManager.RefreshViewsCompleted += new VoiceManager.RefreshViewsCompletedEventHandler(RefreshViewsCompleted);
        }

        [TestFixtureTearDown]
        public void TestFixtureTearDown()
        {
            // Destroy runs once after every test in the fixture has finished.
            Managers.Destroy();
        }
    }
}
