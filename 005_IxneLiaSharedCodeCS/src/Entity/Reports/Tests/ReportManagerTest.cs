/*
 * Tests the report manager with NUnit. It covers the start and stop lifecycle of a standalone
 * ReportManager, creating local reports from a document, a template or in-memory bytes while Word
 * is running, and a range of web-service calls for patients, physicians, worktypes, reports,
 * orders and productivity. The fixture inherits a mock download batch, credentials and test
 * directories from MockDownloadBatchTest. Fixture setup initialises the shared Managers and one
 * Word controller. Per-test setup grinds the mock batch, empties the local report list and its
 * folder, closes open documents and zeroes the Update counter. Each service test authenticates,
 * gets a handler from the manager, runs it with DoCall and checks Result.
 */
using System;
using System.IO;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.WordController2;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
    [TestFixture]
    public class ReportManagerTest : MockDownloadBatchTest
    {

        /// <summary>
        /// Counts Update events raised by the CreateLocalReport handlers that have
        /// arhCreateLocalReport_Update attached. SetUp zeroes it before every test, so each
        /// expected count (7, 8, 9 or 10) covers only that test's DoCall.
        /// </summary>
        private int updateEventCount;

        [Test]
        public void Manager_Interface()
        {
            // This builds its own ReportManager instead of using Managers.ReportManager, so the
            // lifecycle checks leave the shared manager and its Word controller untouched.
            ReportManager manager = new ReportManager();
            // A freshly built manager is expected to have no Word controller, and its report
            // submitter should be Stopped.
            Assert.IsNull(manager.WordController);
            Assert.AreEqual(States.Stopped, manager.ReportSubmitter.State);

            // verify behaviors when Start/Destroy called
            manager.WordController = WordControllerFactory.getWordController();
            manager.ReportSubmitter.VoiceView = new VoiceView();
            // The Word controller and the submitter's VoiceView are both assigned before Start.
            // After Start the submitter is expected to be Running.
            manager.Start();
            Assert.AreEqual(States.Running, manager.ReportSubmitter.State);
            Assert.IsNotNull(manager.WordController);
            // Destroy is expected to undo Start: the controller reference goes back to null and
            // the submitter returns to Stopped.
            manager.Destroy();
            Assert.IsNull(manager.WordController);
            Assert.AreEqual(States.Stopped, manager.ReportSubmitter.State);
        }

        /// <summary>
        /// The Update handler shared by the create-local-report tests. Each event raised during
        /// DoCall adds one to updateEventCount and logs the event's Description, so the count
        /// asserted afterwards equals the number of progress steps the handler reported.
        /// </summary>
        protected void arhCreateLocalReport_Update(object sender, CreateLocalReportEventArgs e)
        {
            updateEventCount++;
            Log.logEvent("Received CreateLocalReportEventArgs on Update: " + e.Description);
        }

        [Test]
        [ExpectedException(typeof(LoggedException))]
        public void CreateLocalReport_FilenameException_AllReportSourcesNull()
        {
            // No document filename, no template filename and no WordDocumentUnsavedBytes are
            // supplied. With no source at all, the test expects LoggedException.
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(null, null, srep, null, true, true, true);

            hand.DoCall();
        }

        [Test]
        [ExpectedException(typeof(LoggedException))]
        public void CreateLocalReport_FilenameException_MoreThanOneReportSourceNotNull()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            // Empty strings make both the document and template arguments non-null. The test
            // expects this rejected with LoggedException just like the all-null case, so an empty
            // string still counts as a supplied source and only one source may be given.
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport("", "", srep, null, true, true, true);

            hand.DoCall();
        }

        [Test]
        public void CreateLocalReport_UnsavedBytes()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            string doc = Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
            // The document's bytes go into WordDocumentUnsavedBytes while both filename arguments
            // stay null. That makes the in-memory bytes the single source, which is what separates
            // this case from the all-null test that throws.
            srep.WordDocumentUnsavedBytes = FileUtil.ReadFile(doc);
            // SetUp cleared LocalReports, so the list starts at zero and the one entry expected
            // afterwards is the report this call creates.
            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(null, null, srep, null, true, true, true);
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            hand.DoCall();

            // verify
            Assert.AreEqual(9, updateEventCount);
            // Creating from bytes is expected to raise nine Update events. The result should be
            // exactly one report flagged IsNewReport, with its WordDocumentFilename open in the
            // shared Word controller.
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
            SuperReport sreport = (SuperReport)Managers.ReportManager.LocalReports[0];
            Assert.IsTrue(Managers.ReportManager.WordController.documentOpen(sreport.WordDocumentFilename));
        }

        [Test]
        public void CreateLocalReport_FromDocument()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            string doc = Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
            // The copy lands in TouchType2\LocalReports under TemporaryDirectory, the same folder
            // SetUp assigned as LocalReports.ReportDirectory. The report is therefore created from
            // a file already inside the local report folder. The third argument lets File.Copy
            // overwrite a copy left by an earlier test.
            string fn = Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\" + FileUtil.GetFileName(doc));
            File.Copy(doc, fn, true);
            // File.Copy carries the source file's attributes across. Resetting them to Normal
            // keeps a read-only copy from making the next File.Copy with overwrite fail on this
            // destination.
            File.SetAttributes(fn, FileAttributes.Normal);

            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(fn, null, srep, null, true, true, true);
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            // Logs a start line before DoCall and a done line after it.
            LogEntry le = Log.createLogEntry("start");
            hand.DoCall();
            le.Flush("done");

            // verify
            Assert.AreEqual(9, updateEventCount);
            // Same expectations as the bytes case: nine Update events, one new report, and its
            // document open in Word.
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
            SuperReport sreport = (SuperReport)Managers.ReportManager.LocalReports[0];
            Assert.IsTrue(Managers.ReportManager.WordController.documentOpen(sreport.WordDocumentFilename));
        }

        [Test]
        public void CreateLocalReport_FromTemplate()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            // The account is fetched through TransAccountManager, which fixture setup enabled.
            // lastUsedTemplateFilename is cleared first, so the later equality check can only pass
            // if template creation wrote the path itself.
            SuperTransAccount account = Managers.TransAccountManager.GetTransAccount("aamt");
            string template = Path.Combine(TestDataDirectory, @"SharedCodeCS\TT_Test_Template_1.dot");
            account.Templates.lastUsedTemplateFilename = null;

            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(null, template, srep, null, true, true, true);
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            hand.DoCall();
            // Creating from a template with all three flags true raises ten Update events, one
            // more than starting from a document or from bytes.
            Assert.AreEqual(10, updateEventCount);
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
            // A successful template creation records the template's path as the account's last
            // used template.
            Assert.AreEqual(template, account.Templates.lastUsedTemplateFilename);
            SuperReport sreport = (SuperReport)Managers.ReportManager.LocalReports[0];
            Assert.IsTrue(Managers.ReportManager.WordController.documentOpen(sreport.WordDocumentFilename));
        }

        [Test]
        public void CreateLocalReport_ReviewChangesFalse()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            SuperTransAccount account = Managers.TransAccountManager.GetTransAccount("aamt");
            string template = Path.Combine(TestDataDirectory, @"SharedCodeCS\TT_Test_Template_1.dot");
            account.Templates.lastUsedTemplateFilename = null;

            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(null, template, srep, null, false, true, true);
            // This differs from the template test only in the fifth argument, which is false.
            // Expected Update events drop from 10 to 8, and the created document must not be open
            // in Word. The report is still added, flagged new, and the template is still recorded
            // on the account.
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            hand.DoCall();

            // verify correct number of actions
            Assert.AreEqual(8, updateEventCount);
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
            Assert.AreEqual(template, account.Templates.lastUsedTemplateFilename);

            // verify document isn't open
            SuperReport sreport = (SuperReport)Managers.ReportManager.LocalReports[0];
            Assert.IsFalse(Managers.ReportManager.WordController.documentOpen(sreport.WordDocumentFilename));
        }

        [Test]
        public void CreateLocalReport_ReplaceBookmarksFalse()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            SuperTransAccount account = Managers.TransAccountManager.GetTransAccount("aamt");
            string template = Path.Combine(TestDataDirectory, @"SharedCodeCS\TT_Test_Template_1.dot");
            account.Templates.lastUsedTemplateFilename = null;

            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(null, template, srep, null, true, false, true);
            // Here only the sixth argument is false, and the expected count drops from 10 to 7.
            // This test does not check whether the document ends up open.
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            hand.DoCall();

            // verify correct number of actions
            Assert.AreEqual(7, updateEventCount);
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
            Assert.AreEqual(template, account.Templates.lastUsedTemplateFilename);
        }

        [Test]
        public void CreateLocalReport_FromDocument_AlreadyInLocalReports()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            string doc = Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
            string fn = Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\" + FileUtil.GetFileName(doc));
            File.Copy(doc, fn, true);
            File.SetAttributes(fn, FileAttributes.Normal);

            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(fn, null, srep, null, true, true, true);
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            hand.DoCall();

            // verify
            Assert.AreEqual(9, updateEventCount);
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
            // re-create report with same info
            hand.DoCall();

            // The same handler was run a second time with the same file and SuperReport.
            // LocalReports must still hold one entry, so repeating the creation does not add a
            // duplicate. The event counter is not rechecked after the second run.
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
        }

        [Test]
        public void CreateLocalReport_LinkToSuperVoice()
        {
            SuperReport srep = new SuperReport();
            srep.Report.transAccount = "aamt";
            // A new SuperVoice is passed as the fourth argument. After DoCall, srep is expected in
            // the voice's LocalSuperReports. The Update count is the same ten as the plain
            // template path.
            SuperVoice svoice = new SuperVoice();
            string template = Path.Combine(TestDataDirectory, @"SharedCodeCS\TT_Test_Template_1.dot");

            Assert.AreEqual(0, Managers.ReportManager.LocalReports.Count);

            // now create report
            AsynchRequestHandlerCreateLocalReport hand = Managers.ReportManager.CreateLocalReport(null, template, srep, svoice, true, true, true);
            hand.Update += new AsynchRequestHandlerCreateLocalReport.UpdateEventHandler(arhCreateLocalReport_Update);
            hand.DoCall();

            Assert.AreEqual(10, updateEventCount);
            Assert.AreEqual(1, Managers.ReportManager.LocalReports.Count);
            Assert.IsTrue(svoice.LocalSuperReports.Contains(srep));
            Assert.IsTrue(((SuperReport)Managers.ReportManager.LocalReports[0]).IsNewReport);
        }

        [Test]
        public void Grind()
        {
            // verify
            Managers.ReportManager.Grind(PrimaryMockDownloadBatch);
            // Grind processes the inherited mock download batch. Every report then in
            // RejectedReportsView must have non-null UserRelationships and a UserId other than 1.
            // If the view is empty, the loop asserts nothing.
            foreach (SuperReport sr in Managers.ReportManager.RejectedReportsView)
            {
                Assert.IsNotNull(sr.UserRelationships);
                Assert.IsFalse(sr.UserId == 1);
            }
        }

        [Test]
        public void CreatePatient()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Create Patient
            AsynchRequestHandlerCreatePatient pathnd;
            // Each web-service test from here on calls Managers.Authenticate with the base
            // fixture's credentials before building its handler. SearchReports uses the manager
            // credentials; every other test uses the other pair.
            SuperPatient spt = new SuperPatient();
            spt.Patient = new Patient();
            spt.Patient.firstName = "Flippy";
            spt.Patient.lastName = "Jacks";
            spt.Patient.middleName = "Jacko";
            spt.Patient.transAccount = "aamt";
            // The second argument is true. The test checks only that the service returned a
            // non-null Result.
            pathnd = Managers.ReportManager.CreatePatient(spt, true);
            pathnd.DoCall();
            Assert.IsNotNull(pathnd.Result);
        }

        [Test]
        public void UpdatePatient()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Create Patient
            SuperPatient spt = new SuperPatient();
            spt.Patient = new Patient();
            spt.Patient.transAccount = "aamt";
            // The patient is identified by account, global patient id and mrn. First and last name
            // are set after the identifiers and sent along with them.
            spt.Patient.telsarixGlobalPatientId = "2818445";
            spt.Patient.mrn = "208365";

            spt.Patient.firstName = "Sample";
            spt.Patient.lastName = "Testperson";

            AsynchRequestHandlerUpdatePatient pathnd;
            pathnd = Managers.ReportManager.UpdatePatient(spt);
            pathnd.DoCall();
            Assert.IsNotNull(pathnd.Result);
        }

        [Test]
        public void GetPatient()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Create Patient
            SuperPatient spt = new SuperPatient();
            // No Patient is assigned before this line. The parameterless SuperPatient constructor
            // must therefore already supply one, unlike CreatePatient and UpdatePatient, which
            // replace it with a new Patient.
            spt.Patient.telsarixGlobalPatientId = "3313";
            AsynchRequestHandlerGetPatient pathnd;
            pathnd = Managers.ReportManager.GetPatient(spt);
            pathnd.DoCall();
            Assert.IsNotNull(pathnd.Result, "GetPatient");
        }

        [Test]
        public void GetPatient_patientNotFound_returnNullPatient()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Search for a patient that does not exist
            SuperPatient spt = new SuperPatient();
            // An identifier with no matching record is expected to come back as a null Result, not
            // an exception. Callers of GetPatient must check for null.
            spt.Patient.telsarixGlobalPatientId = "082340920348";
            AsynchRequestHandlerGetPatient pathnd;
            pathnd = Managers.ReportManager.GetPatient(spt);
            pathnd.DoCall();
            // Since the patient was not found: return null for result!
            Assert.IsNull(pathnd.Result, "GetPatient");
        }

        [Test]
        public void AllPatientActions_ExceptMerge()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // transAccounts is a one-element array holding the account. The same criteria object,
            // with its last-name filter, drives both SearchPatients and SearchPatientsWithReports.
            PatientSearchCriteria pSearch = new PatientSearchCriteria();
            pSearch.transAccounts = new string[1];
            pSearch.transAccounts[0] = "aamt";
            pSearch.lastName = "ba";
            AsynchRequestHandlerSearchPatients pathnd;

            // Search Patients
            pathnd = Managers.ReportManager.SearchPatients(pSearch);
            pathnd.DoCall();
            Assert.IsNotNull(pathnd.Result, "SearchPatients");


            // Searching with reports
            AsynchRequestHandlerSearchPatientsWithReports srathnd;
            srathnd = Managers.ReportManager.SearchPatientsWithReports(pSearch);
            srathnd.DoCall();
            Assert.IsNotNull(srathnd.Result, "SearchPatientsWithReports");
        }

        [Test]
        [ExpectedException(typeof(IdDoesNotExistException))] // Should throw IdDoesNotExistException...we're only testing if the web service works
        public void MergePatient()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            AsynchRequestHandlerMergePatient mergehnd;
            // Both patient arguments are the same unknown identifier, and the third argument is
            // the account.
            mergehnd = Managers.ReportManager.MergePatient("this patient does not exists12458924", "this patient does not exists12458924", "aamt");
            mergehnd.DoCall();
        }

        [Test]
        public void AllPhysicianActions()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Physician search criteria combine a last name with a one-element account array,
            // following the same pattern as the patient search.
            PhysicianSearchCriteria pSearch = new PhysicianSearchCriteria();
            pSearch.lastName = "Testdoctor";
            pSearch.transAccounts = new string[1];
            pSearch.transAccounts[0] = "aamt";
            AsynchRequestHandlerSearchPhysicians pathnd;

            // Search Physician
            pathnd = Managers.ReportManager.SearchPhysicians(pSearch);
            pathnd.DoCall();
            Assert.IsNotNull(pathnd.Result, "SearchPhysicians");
        }

        [Test]
        public void AllWorktypeActions()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Search Worktype
            ReportWorktypeSearchCriteria pSearch = new ReportWorktypeSearchCriteria();
            // Only the account is set, so no other field narrows the worktype search.
            pSearch.transAccounts = new string[1];
            pSearch.transAccounts[0] = "aamt";
            AsynchRequestHandlerSearchReportWorktypes pathnd;
            pathnd = Managers.ReportManager.SearchReportWorktypes(pSearch);
            pathnd.DoCall();
            Assert.IsNotNull(pathnd.Result, "SearchReportWorktypes");
        }

        [Test]
        public void SearchReports()
        {
            // authenticate
            Managers.Authenticate(UserNameManager, PasswordManager);
            AsynchRequestHandlerSearchReports rpHandler;
            ReportSearchCriteria rSearch = new ReportSearchCriteria();
            rSearch.searchAccounts = new string[1];
            rSearch.searchAccounts[0] = "aamt";
            // The search window starts sixty days before now, turned into a string by
            // DateUtil.MakeShortOracleDateString for lastModifiedDateFrom. Result[0] is read
            // directly, so the test needs at least one report for the account modified in that
            // window.
            DateTime dt = DateTime.Now.Subtract(new TimeSpan(60, 0, 0, 0));
            rSearch.lastModifiedDateFrom = DateUtil.MakeShortOracleDateString(dt);
            rpHandler = Managers.ReportManager.SearchReports(rSearch);
            rpHandler.DoCall();
            Assert.IsNotNull(rpHandler.Result);
            // The first returned report must have user relationships filled in and a UserId other
            // than -1.
            Assert.IsNotNull(((SuperReport)rpHandler.Result[0]).UserRelationships);
            Assert.IsTrue(((SuperReport)rpHandler.Result[0]).UserId != -1);
        }

        [Test]
        public void GetReportInformationAndFile()
        {
            // Requires report that exists
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            SuperReport sr = new SuperReport();
            // globalTelsarixReportId and id are both set to the same value, and the account is set
            // too.
            sr.report.globalTelsarixReportId = "6481110";
            sr.report.id = "6481110";
            sr.report.transAccount = "aamt";

            AsynchRequestHandlerGetReportInformationAndFile ghnd;
            // DOCUMENT_FORMAT_WORD selects the file format requested. The result must carry both
            // the report metadata and the file contents in wordDocumentUnsavedBytes.
            int docFormat = TransWrapper.DOCUMENT_FORMAT_WORD;
            ghnd = Managers.ReportManager.GetReportInformationAndFile(sr, docFormat);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
            Assert.IsNotNull(ghnd.Result.wordDocumentUnsavedBytes);
            Assert.IsNotNull(ghnd.Result.report);
        }

        [Test]
        public void GetReportInformation()
        {
            // Requires a report that exists

            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            SuperReport sr = new SuperReport();
            // Only the global report id is set here, while the combined information-and-file
            // request also sets id and account.
            sr.report.globalTelsarixReportId = "6481110";

            AsynchRequestHandlerGetReportInformation ghnd;
            ghnd = Managers.ReportManager.GetReportInformation(sr);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
        }

        [Test]
        public void GetReportFile()
        {
            // Requires a report that exists

            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            AsynchRequestHandlerGetReportFile ghnd;
            // GetReportFile takes the account, a numeric report id and the format directly, rather
            // than a SuperReport.
            ghnd = Managers.ReportManager.GetReportFile("aamt", 6481110, TransWrapper.DOCUMENT_FORMAT_WORD);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
        }


        [Test]
        public void GetReportsByVoiceId()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            AsynchRequestHandlerGetReportsByVoiceId ghnd;
            ghnd = Managers.ReportManager.GetReportsByVoiceId("198344");
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
        }

        [Test]
        [ExpectedException(typeof(NotEnoughInformationException))]
        public void DeleteReport()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            AsynchRequestHandlerDeleteReport dhnd;
            SuperReport report = new SuperReport();
            // A blank SuperReport has no identifiers set, so DeleteReport is expected to throw
            // NotEnoughInformationException when the handler runs.
            dhnd = Managers.ReportManager.DeleteReport(report);
            dhnd.DoCall();
            // No verification -- we're only checking if the web service works
        }

        [Test]
        public void GetPatientReports()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            AsynchRequestHandlerGetPatientReports ghnd;
            // GetPatientReports takes an array of patients. This test passes one element carrying
            // only a global id and an account.
            Patient[] p = new Patient[1];
            p[0] = new Patient();
            p[0].telsarixGlobalPatientId = "1";
            p[0].transAccount = "aamt";
            ghnd = Managers.ReportManager.GetPatientReports(p);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
        }

        [Test]
        public void AllReportActions()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            Report report = new Report();
            report.id = "6481110";
            report.transId = "6438081";
            report.transAccount = "aamt";

            // This SuperReport wraps a Report built beforehand, instead of using the parameterless
            // constructor that other tests fill in afterwards. The note and the integer 1 are
            // passed to AddReportNote.
            SuperReport sr = new SuperReport(report);
            ReportNote n = new ReportNote();
            n.note = "Testing the note out";

            AsynchRequestHandlerAddReportNote ahnd;
            ahnd = Managers.ReportManager.AddReportNote(sr, n, 1);
            ahnd.DoCall();
            Assert.IsNotNull(ahnd.Result, "AddReportNote");
        }

        [Test]
        public void SearchOrders()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            OrderSearchCriteria libSearch = new OrderSearchCriteria();
            libSearch.transAccount = "aamt";
            DateTime dt = DateTime.Now.Subtract(new TimeSpan(60, 0, 0, 0));
            // The date-of-service window starts sixty days back, formatted the same way as in
            // SearchReports, and is filtered further by patient mrn.
            libSearch.dateOfServiceFrom = DateUtil.MakeShortOracleDateString(dt);
            libSearch.patientMrn = "01";

            AsynchRequestHandlerSearchOrders oHandler;
            oHandler = Managers.ReportManager.SearchOrders(libSearch);
            oHandler.DoCall();
            Assert.IsNotNull(oHandler.Result);
        }

        [Test]
        public void CreateOrder()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            // order.transAccount is set without assigning an order first, so the SuperOrder
            // constructor supplies one. The patient is created explicitly, and CreateOrder's
            // second argument is null.
            SuperOrder sOrder = new SuperOrder();
            sOrder.order.transAccount = "aamt";

            sOrder.order.patient = new Patient();
            sOrder.order.patient.mrn = "01";

            AsynchRequestHandlerCreateOrder oHandler;
            oHandler = Managers.ReportManager.CreateOrder(sOrder, null);
            oHandler.DoCall();
            Assert.IsNotNull(oHandler.Result);
        }

        [Test]
        public void UpdateOrder()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            SuperOrder sOrder = new SuperOrder();
            sOrder.order.transAccount = "aamt";

            sOrder.order.patient = new Patient();
            sOrder.order.patient.mrn = "01";

            sOrder.order.accountNumber = "123";
            sOrder.order.encounterId = "321";
            // On top of the create fields, the update also sets account number, encounter id and
            // order id. The second argument is null, as with CreateOrder.
            sOrder.order.id = "364";

            AsynchRequestHandlerUpdateOrder oHandler;
            oHandler = Managers.ReportManager.UpdateOrder(sOrder, null);
            oHandler.DoCall();
            Assert.IsNotNull(oHandler.Result);
        }

        [Test]
        public void GetOrder()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            // First Create an Order that is known to be in the system
            Order o = new Order();
            o.transAccount = "aamt";
            o.patient = new Patient();
            o.patient.mrn = "01";

            AsynchRequestHandlerCreateOrder cHandler;
            // The lookup below uses the order returned in cHandler.Result, not o, so any
            // identifiers assigned when the order was created are part of the GetOrder request.
            cHandler = Managers.ReportManager.CreateOrder(new SuperOrder(o), null);
            cHandler.DoCall();
            Assert.IsNotNull(cHandler.Result);

            // Get the order
            AsynchRequestHandlerGetOrder ghnd;
            SuperOrder sOrder = new SuperOrder();
            sOrder.order = cHandler.Result.order;
            ghnd = Managers.ReportManager.GetOrder(sOrder);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result, "GetOrder");
        }

        [Test]
        public void GetOrderAndOrderRoutingSlip()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            // First Create an Order that is known to be in the system
            Order o = new Order();
            o.transAccount = "aamt";
            o.patient = new Patient();
            o.patient.mrn = "01";

            AsynchRequestHandlerCreateOrder cHandler;
            cHandler = Managers.ReportManager.CreateOrder(new SuperOrder(o), null);
            cHandler.DoCall();
            Assert.IsNotNull(cHandler.Result);

            // Get the order
            AsynchRequestHandlerGetOrderAndOrderRoutingSlip ghnd;
            SuperOrder sOrder = new SuperOrder();
            sOrder.order = cHandler.Result.order;
            // GetOrderAndOrderRoutingSlips fills two results, the order in Result and the slips in
            // ResultRoutingSlip. The test requires both to be non-null.
            ghnd = Managers.ReportManager.GetOrderAndOrderRoutingSlips(sOrder);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result, "Order");
            Assert.IsNotNull(ghnd.ResultRoutingSlip, "Routingslip");
        }

        [Test]
        public void GetOrder_orderNotFound_returnNullSuperOrder()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // Get an order that does not exist
            AsynchRequestHandlerGetOrder ghnd;
            SuperOrder sOrder = new SuperOrder();
            // The order is assigned explicitly here and carries only a global id with no matching
            // record. GetOrder is expected to return a null Result rather than throw.
            sOrder.order = new Order();
            sOrder.order.telsarixGlobalOrderId = "1982304982171";
            ghnd = Managers.ReportManager.GetOrder(sOrder);
            ghnd.DoCall();
            // Since the order was not found: return null for result!
            Assert.IsNull(ghnd.Result, "GetOrder");
        }

        [Test]
        public void AllOrderActions()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            // This is the same account and mrn search as SearchOrders, but with no date-of-service
            // lower bound.
            OrderSearchCriteria libSearch = new OrderSearchCriteria();
            libSearch.transAccount = "aamt";
            libSearch.patientMrn = "01";
            AsynchRequestHandlerSearchOrders oHandler;

            // - 01 Search Order:
            oHandler = Managers.ReportManager.SearchOrders(libSearch);
            oHandler.DoCall();
            Assert.IsNotNull(oHandler.Result, "SearchOrders");
        }

        [Test]
        public void getOrderRoutingSlips()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            AsynchRequestHandlerGetOrderRoutingSlips ghnd;
            Order order = new Order();
            // Order routing slips are requested for a plain Order identified by id and account,
            // not for a SuperOrder.
            order.id = "4162";
            order.transAccount = "aamt";
            ghnd = Managers.ReportManager.GetOrderRoutingSlips(order);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
        }

        [Test]
        public void GetReportRoutingSlips()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            AsynchRequestHandlerGetReportRoutingSlips ghnd;
            SuperReport report = new SuperReport();
            report.report.transAccount = "aamt";
            report.report.id = "6481110";
            report.report.transId = "6438081";
            // Report routing slips are requested for a SuperReport identified by account, id and
            // transId together.
            ghnd = Managers.ReportManager.GetReportRoutingSlips(report);
            ghnd.DoCall();
            Assert.IsNotNull(ghnd.Result);
        }

        [Test]
        public void GetMyProductivity()
        {
            // authenticate
            Managers.Authenticate(UserNameIxnelia,PasswordIxnelia);

            AsynchRequestHandlerGetMyProductivity arhProd;

            // Getting my productivity report
            ProductivitySearchCriteria prodReport = new ProductivitySearchCriteria();
            // The date range arrives as preformatted strings, not through DateUtil, and
            // charsPerLine is a string. Accounts are given as TransAccount objects matched by
            // name, unlike the string arrays the other criteria use.
            prodReport.beginSearchDate = "07/01/2006";
            prodReport.endSearchDate = "10/01/2006";
            prodReport.groupingType = 0;
            prodReport.charsPerLine = "65";
            prodReport.transAccounts = new TransAccount[1];
            prodReport.transAccounts[0] = new TransAccount();
            prodReport.transAccounts[0].name = "aamt";
            arhProd = Managers.ReportManager.GetMyProductivity(prodReport);
            arhProd.DoCall();
            Assert.IsNotNull(arhProd.Result);
        }

        [TestFixtureSetUp]
        public override void TestFixtureSetUp()
        { 
            // Runs once for the fixture. The base setup runs first so the mock batch and
            // directories exist. Both manager flags are set before Initialize, running Word
            // applications are killed, and then one controller is installed on the shared
            // ReportManager. Every create test and SetUp's closeDocuments use that controller.
            base.TestFixtureSetUp();
            Managers.ReportManagerEnabled = true;
            Managers.TransAccountManagerEnabled = true;
            Managers.Initialize();
            WordUtil.KillWordApplications();
            Managers.ReportManager.WordController = WordControllerFactory.getWordController();
        }

        [SetUp]
        public override void SetUp()
        {
            base.SetUp();
            // Grinds the primary mock batch before every test, so the managers start from the same
            // downloaded state each time.
            Managers.Grind(PrimaryMockDownloadBatch);
            Managers.ReportManager.LocalReports.Clear(); // reset our list; otherwise references are kept and new reports added
            // Local reports go under the test's temporary directory, the same folder the document
            // tests copy their source file into.
            Managers.ReportManager.LocalReports.ReportDirectory = Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports");
            // Closing documents left open by the previous test means the documentOpen checks
            // reflect only documents opened by the current test.
            Managers.ReportManager.WordController.closeDocuments();
            // The folder is created before it is emptied, so EmptyDirectory has a folder to work
            // on even on the first run. Clearing it removes files from earlier tests that the
            // duplicate check could otherwise find.
            Directory.CreateDirectory(Managers.ReportManager.LocalReports.ReportDirectory);
            FileUtil.EmptyDirectory(Managers.ReportManager.LocalReports.ReportDirectory);
            // Zeroes the shared Update counter so each test's expected event count starts from
            // nothing.
            updateEventCount = 0;
        }

        [TestFixtureTearDown]
        public void TestFixtureTearDown()
        { 
            // The Word controller is cleaned up before Managers.Destroy, the reverse of fixture
            // setup, which initialised the managers before installing the controller.
            Managers.ReportManager.WordController.cleanUp();
            Managers.Destroy();
        }
    }
}
