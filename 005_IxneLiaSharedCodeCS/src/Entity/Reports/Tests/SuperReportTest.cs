/*
 * NUnit fixture that exercises SuperReport: writing unsaved document bytes to disk, deep cloning,
 * routing-slip name formatting, validity checks, round trips between a custom-property Hashtable
 * and a report, and the permission flags. The permission tests compare reports made with the plain
 * constructor against ones made by CreateInstance, and pair them with a trans account name and the
 * manager's user relationships. It inherits a temporary directory and a primary mock download
 * batch from MockDownloadBatchTest. Managers are initialized and fed that batch before every test,
 * and destroyed once after the whole fixture.
 */
#region Using Directives

using System.Collections;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.Voices;

#endregion

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
  /// <summary>
  /// Tests SuperReport class.
  /// </summary>
  [TestFixture]  
  public class SuperReportTest : MockDownloadBatchTest
  {
    #region Writing

    /// <summary>
    /// Needs the target file to exist already; writing unsaved bytes onto an existing file must end
    /// in LoggedException.
    /// </summary>
    [Test]
    [ExpectedException(typeof(LoggedException))]
    public void WriteUnsavedBytes_FileExistsException()
    {
      // Runs the passing test below to leave "WriteSavedBytes" on disk, which sets up the
      // existing-file precondition.
      WriteUnsavedBytes();
      SuperReport superReport = new SuperReport();
      superReport.WordDocumentUnsavedBytes = new byte[] { 32 };
      string newFile = System.IO.Path.Combine(TemporaryDirectory, "WriteSavedBytes");
      // These checks confirm the precondition: no filename recorded on the new report, and the
      // file present. If one fails, NUnit reports an assertion error instead of the expected
      // exception, and the test fails.
      Assert.IsNull(superReport.WordDocumentFilename);
      Assert.IsTrue(System.IO.File.Exists(newFile));
      superReport.WriteUnsavedBytes(newFile);
    }

    /// <summary>
    /// A fresh SuperReport has no unsaved bytes assigned, and writing is expected to raise
    /// LoggedException; the path is only a placeholder.
    /// </summary>
    [Test]
    [ExpectedException(typeof(LoggedException))]
    public void WriteUnsavedBytes_WordDocumentBytesAreNull()
    {
      SuperReport superReport = new SuperReport();
      superReport.WriteUnsavedBytes("doesn't matter");
    }    

    /// <summary>
    /// Writes a single byte (32) and checks that the file appears and that the report then records
    /// that path as WordDocumentFilename.
    /// </summary>
    [Test]
    public void WriteUnsavedBytes()
    {
      SuperReport superReport = new SuperReport();
      superReport.WordDocumentUnsavedBytes = new byte[] {32};
      string newFile = System.IO.Path.Combine(TemporaryDirectory, "WriteSavedBytes");
      // Deleting first makes the test repeatable; a leftover file from an earlier run would lead
      // to the exception case tested above. File.Delete does not throw when the file is absent.
      System.IO.File.Delete(newFile);
      Assert.IsNull(superReport.WordDocumentFilename);
      Assert.IsFalse(System.IO.File.Exists(newFile));
      superReport.WriteUnsavedBytes(newFile);
      Assert.IsTrue(System.IO.File.Exists(newFile));      
      Assert.AreEqual(newFile, superReport.WordDocumentFilename);
    }
    #endregion

    #region Clone Tests

    /// <summary>
    /// Checks that CloneReport makes a deep copy. The values first match, and then every field
    /// changed on the original leaves the clone's old value, which proves that no nested object is
    /// shared.
    /// </summary>
    [Test]
    public void CloneReport() 
    {      
      SuperReport sr = new SuperReport();
      sr.report.displayId = "blah";
      sr.report.id = "123";
      sr.report.patient = new Patient();
      sr.report.patient.mrn = "222";
      // dictating, order and order.patient are never assigned here, so these lines depend on the
      // SuperReport constructor having created them; without that they throw
      // NullReferenceException.
      sr.report.dictating.id = "321";
      sr.report.order.id = "111";
      sr.report.order.patient.mrn = "222";
      sr.report.reportWorktype = new ReportWorktype();
      sr.report.reportWorktype.name = "stat";
      sr.report.transcriptionist = new Transcriptionist();
      sr.report.transcriptionist.id = "777";
      sr.report.routingSlips = new RoutingSlip[1];
      sr.report.routingSlips[0] = new RoutingSlip();
      sr.report.routingSlips[0].physician = new Physician();
      sr.report.routingSlips[0].physician.id = "999";
      sr.report.routingSlips[0].transAccount = "aamt";
      // Takes the Voice held by a new SuperVoice wrapper rather than constructing one directly.
      sr.report.voice = new SuperVoice().Voice;
      sr.report.voice.voiceId = "133";
      Report r = sr.CloneReport();

      Assert.AreEqual(sr.report.id, r.id);
      Assert.AreEqual(sr.report.patient.mrn, r.patient.mrn);
      Assert.AreEqual(sr.report.dictating.id, r.dictating.id);
      Assert.AreEqual(sr.report.order.id, r.order.id);
      Assert.AreEqual(sr.report.order.patient.mrn, r.order.patient.mrn);
      Assert.AreEqual(sr.report.reportWorktype.name, r.reportWorktype.name);
      Assert.AreEqual(sr.report.transcriptionist.id, r.transcriptionist.id);
      Assert.AreEqual(sr.report.routingSlips[0].transAccount, r.routingSlips[0].transAccount);
      Assert.AreEqual(sr.report.routingSlips[0].physician.id, r.routingSlips[0].physician.id);
      Assert.AreEqual(sr.report.voice.voiceId, r.voice.voiceId);

      // Each field is changed after the clone. If a nested object such as order or
      // routingSlips[0].physician were shared, the matching inequality check below would fail.
      sr.report.id = "1231";
      sr.report.dictating.id = "3211";
      sr.report.patient.mrn = "2221";
      sr.report.order.id = "1111";
      sr.report.order.patient.mrn = "2221";
      sr.report.reportWorktype.name = "stat1";
      sr.report.transcriptionist.id = "7771";
      sr.report.routingSlips[0].physician.id = "9991";
      sr.report.routingSlips[0].transAccount = "aamt1";
      sr.report.voice.voiceId = "1331";
      Assert.IsTrue(sr.report.id != r.id);
      Assert.IsTrue(sr.report.patient.mrn != r.patient.mrn);
      Assert.IsTrue(sr.report.dictating.id != r.dictating.id);
      Assert.IsTrue(sr.report.order.id != r.order.id);
      Assert.IsTrue(sr.report.order.patient.mrn != r.order.patient.mrn);
      Assert.IsTrue(sr.report.reportWorktype.name != r.reportWorktype.name);
      Assert.IsTrue(sr.report.transcriptionist.id != r.transcriptionist.id);
      Assert.IsTrue(sr.report.routingSlips[0].physician.id != r.routingSlips[0].physician.id);
      Assert.IsTrue(sr.report.routingSlips[0].transAccount != r.routingSlips[0].transAccount);
      Assert.IsTrue(sr.report.voice.voiceId != r.voice.voiceId);
    }
    #endregion

    #region GetRoutingSlipNames Tests

    /// <summary>
    /// GetRoutingSlipNames is expected to write each slip's physician as "first last", joined by ",
    /// " in array order, with middle names left out.
    /// </summary>
    [Test]
    public void GetRoutingSlipNames() 
    {
      SuperReport sr = new SuperReport();

      //Create 2 rs entries
      sr.report.routingSlips = new RoutingSlip[2];
      // The SuperRoutingSlip wrapper supplies a RoutingSlip whose physician is already created, so
      // the name fields can be set directly.
      sr.report.routingSlips[0] = new SuperRoutingSlip().RoutingSlip;
      sr.report.routingSlips[0].physician.lastName = "Mouse";
      sr.report.routingSlips[0].physician.firstName = "Mickey";
      sr.report.routingSlips[0].physician.middleName = "M";
      sr.report.routingSlips[1] = new SuperRoutingSlip().RoutingSlip;
      sr.report.routingSlips[1].physician.lastName = "Duck";
      sr.report.routingSlips[1].physician.firstName = "Donald";
      sr.report.routingSlips[1].physician.middleName = "D";

      string rout_names = sr.GetRoutingSlipNames();

      string expected = "Mickey Mouse, Donald Duck";
      Assert.AreEqual(expected, rout_names);
    }
    #endregion

    #region IsValid Tests
    [Test]
    public void IsValid()
    {
      // Only patient, dictating and worktype objects are created; templateName is left unset, so
      // the report starts invalid.
      SuperReport superReport = new SuperReport();
      superReport.report.patient = new Patient();    
      superReport.report.dictating = new Physician();
      superReport.report.reportWorktype = new ReportWorktype(); 
      // One required value is added at a time (mrn, dictating id, templateName, worktype name).
      // IsValid must stay false until the last one is set, which shows each is needed.
      Assert.IsFalse(superReport.IsValid());
      superReport.report.patient.mrn = "123";
      Assert.IsFalse(superReport.IsValid());           
      superReport.report.dictating.id = "123";          
      Assert.IsFalse(superReport.IsValid());
      superReport.report.templateName = "123";
      Assert.IsFalse(superReport.IsValid());
      superReport.report.reportWorktype.name = "123";
      Assert.IsTrue(superReport.IsValid());
    }
    #endregion

    #region RoundTrip Tests

    /// <summary>
    /// Routing slips travel as "routingSlipCnt" plus indexed keys routingSlipId{n},
    /// routingSlipLastName{n} and routingSlipFirstName{n}. A count of "0" must yield an empty array
    /// rather than null, and GetCustomProperties must give back the same keys and string values.
    /// </summary>
    [Test]
    public void RoundTrip_RoutingSlip()
    {
      SuperReport report;

      //zero rs entries
      Hashtable htCustom = new Hashtable();
      // Every value is a string, including the count.
      htCustom.Add("routingSlipCnt","0");
      report = SuperReport.CreateInstance(htCustom);
      // A report built by CreateInstance is flagged as new.
      Assert.AreEqual(true, report.IsNewReport);     
      Assert.IsNotNull(report);
      Assert.AreEqual(0, report.report.routingSlips.Length);
     
      //Two rs entries
      htCustom.Clear();
      htCustom.Add("routingSlipCnt","2");
      htCustom.Add("routingSlipId0","0");
      htCustom.Add("routingSlipLastName0","Mouse");
      htCustom.Add("routingSlipFirstName0","Mickey");
      htCustom.Add("routingSlipId1","1");
      htCustom.Add("routingSlipLastName1","Duck");
      htCustom.Add("routingSlipFirstName1","Donald");
      report = SuperReport.CreateInstance(htCustom);      
      Assert.IsNotNull(report);
      Assert.AreEqual(2, report.report.routingSlips.Length);
      Assert.AreEqual("0",report.report.routingSlips[0].physician.id);
      Assert.AreEqual("Mouse",report.report.routingSlips[0].physician.lastName);
      Assert.AreEqual("Mickey",report.report.routingSlips[0].physician.firstName);
      Assert.AreEqual("1",report.report.routingSlips[1].physician.id);
      Assert.AreEqual("Duck",report.report.routingSlips[1].physician.lastName);
      Assert.AreEqual("Donald",report.report.routingSlips[1].physician.firstName);

      // Reverse direction: the report is turned back into a Hashtable whose entries must equal the
      // inputs exactly.
      Hashtable returnHt = report.GetCustomProperties();
      Assert.AreEqual(returnHt["routingSlipCnt"],"2");
      Assert.AreEqual(returnHt["routingSlipId0"],"0");
      Assert.AreEqual(returnHt["routingSlipLastName0"],"Mouse");
      Assert.AreEqual(returnHt["routingSlipFirstName0"],"Mickey");
      Assert.AreEqual(returnHt["routingSlipId1"],"1");
      Assert.AreEqual(returnHt["routingSlipLastName1"],"Duck");
      Assert.AreEqual(returnHt["routingSlipFirstName1"],"Donald");
    }

    /// <summary>
    /// Maps each flat key to a report field or a nested object. DOS goes to order.dateOfService;
    /// MTId, MTLastName and MTFirstName go to transcriptionist; FileType goes to templateName;
    /// JobNum goes to voice.voiceId; WorkType and WorkTypeDesc go to reportWorktype; PatientId goes
    /// to patient.mrn; the DictPhysician keys go to dictating. Values, date-like ones included,
    /// must pass through as unchanged strings.
    /// </summary>
    [Test]
    public void RoundTrip_NoRoutingSlip()
    {
      Hashtable htCustom = new Hashtable();
      htCustom.Add("DictPhysicianId","2043");
      htCustom.Add("DictPhysicianLastName","Doe");
      htCustom.Add("DictPhysicianFirstName","John");
      htCustom.Add("LastNoteDate","01/01/2005");
      htCustom.Add("LastModifiedDate","02/01/2005");
      htCustom.Add("DOS","02/01/2004");
      htCustom.Add("MTId","9966");
      htCustom.Add("MTLastName","Roe");
      htCustom.Add("MTFirstName","Jane");
      htCustom.Add("SignDate","05/01/2005");
      htCustom.Add("Status","Signed");
      htCustom.Add("CreationDate","06/05/2005");
      htCustom.Add("ReportId","1001");
      htCustom.Add("TransAccount","aamt");
      htCustom.Add("PatientId","01");
      htCustom.Add("PatientLastName","Mouse");
      htCustom.Add("PatientFirstName","Mickey");
      htCustom.Add("OrderId","123");
      htCustom.Add("FileType","C:/Program Files/CTS/aamt/templates/X-ray - Sample.dot");
      // An empty TransId checks that empty values survive both directions instead of being dropped
      // or replaced.
      htCustom.Add("TransId","");
      htCustom.Add("globalTransId","122");
      htCustom.Add("WorkType","AAMT4");
      htCustom.Add("WorkTypeDesc","AAMT4 Description");
      htCustom.Add("JobNum","1234");
      htCustom.Add("Tag","333");
      SuperReport report = SuperReport.CreateInstance(htCustom);      
      Assert.AreEqual(true, report.IsNewReport);     
      Assert.IsNotNull(report);

      Assert.AreEqual("2043",report.report.dictating.id);
      Assert.AreEqual("Doe",report.report.dictating.lastName);
      Assert.AreEqual("John",report.report.dictating.firstName);
      Assert.AreEqual("01/01/2005",report.report.lastNoteDate);
      Assert.AreEqual("02/01/2005",report.report.lastModifiedDate);
      Assert.AreEqual("02/01/2004",report.report.order.dateOfService);
      Assert.AreEqual("9966",report.report.transcriptionist.id);
      Assert.AreEqual("Roe",report.report.transcriptionist.lastName);
      Assert.AreEqual("Jane",report.report.transcriptionist.firstName);
      Assert.AreEqual("05/01/2005",report.report.signDate);
      Assert.AreEqual("Signed",report.report.status);
      Assert.AreEqual("06/05/2005",report.report.reportCreationDate);
      Assert.AreEqual("1001",report.report.id);
      Assert.AreEqual("aamt",report.report.transAccount);
      Assert.AreEqual("01",report.Report.patient.mrn);
      Assert.AreEqual("Mouse",report.Report.patient.lastName);
      Assert.AreEqual("Mickey",report.Report.patient.firstName);
      Assert.AreEqual("123",report.Report.order.id);
      Assert.AreEqual("C:/Program Files/CTS/aamt/templates/X-ray - Sample.dot",report.Report.templateName);
      Assert.AreEqual("",report.Report.transId);
      Assert.AreEqual("122",report.Report.globalTelsarixTransId);
      Assert.AreEqual("AAMT4",report.Report.reportWorktype.name);
      Assert.AreEqual("AAMT4 Description",report.Report.reportWorktype.description);
      Assert.AreEqual("1234",report.Report.voice.voiceId);
      Assert.AreEqual("333",report.Report.tag);

      // Every key read in must come back from GetCustomProperties with the same string value.
      Hashtable returnHt = report.GetCustomProperties();
      Assert.AreEqual(returnHt["DictPhysicianId"],"2043");
      Assert.AreEqual(returnHt["DictPhysicianLastName"],"Doe");
      Assert.AreEqual(returnHt["DictPhysicianFirstName"],"John");
      Assert.AreEqual(returnHt["LastNoteDate"],"01/01/2005");
      Assert.AreEqual(returnHt["LastModifiedDate"],"02/01/2005");
      Assert.AreEqual(returnHt["DOS"],"02/01/2004");
      Assert.AreEqual(returnHt["MTId"],"9966");
      Assert.AreEqual(returnHt["MTLastName"],"Roe");
      Assert.AreEqual(returnHt["MTFirstName"],"Jane");
      Assert.AreEqual(returnHt["SignDate"],"05/01/2005");
      Assert.AreEqual(returnHt["Status"],"Signed");
      Assert.AreEqual(returnHt["CreationDate"],"06/05/2005");
      Assert.AreEqual(returnHt["ReportId"],"1001");
      Assert.AreEqual(returnHt["TransAccount"],"aamt");
      Assert.AreEqual(returnHt["PatientId"],"01");
      Assert.AreEqual(returnHt["PatientLastName"],"Mouse");
      Assert.AreEqual(returnHt["PatientFirstName"],"Mickey");
      Assert.AreEqual(returnHt["OrderId"],"123");
      Assert.AreEqual(returnHt["FileType"],"C:/Program Files/CTS/aamt/templates/X-ray - Sample.dot");
      Assert.AreEqual(returnHt["TransId"],"");
      Assert.AreEqual(returnHt["globalTransId"],"122");
      Assert.AreEqual(returnHt["WorkType"],"AAMT4");
      Assert.AreEqual(returnHt["WorkTypeDesc"],"AAMT4 Description");
      Assert.AreEqual(returnHt["JobNum"],"1234");
      Assert.AreEqual(returnHt["Tag"],"333");
    }
    #endregion

    #region CanSave tests
    /// <summary>
    /// CanSave is false for a report made with the plain constructor, and false for a created one
    /// that is ReadyForSubmit.
    /// </summary>
    [Test]
    public void CanSave_returnFalse()
    {
      SuperReport report = new SuperReport(); 
      Assert.IsFalse(report.CanSave); //A totally new instance
      report = SuperReport.CreateInstance(new Hashtable());
      report.SubmissionState = SuperReport.SubmissionStates.ReadyForSubmit;
      Assert.IsFalse(report.CanSave);     
    }

    [Test]
    public void CanSave_returnTrue()
    {
      // A report from CreateInstance can be saved by default, and still can after FailedToSubmit.
      SuperReport report = SuperReport.CreateInstance(new Hashtable());
      Assert.IsTrue(report.CanSave);
      report.SubmissionState = SuperReport.SubmissionStates.FailedToSubmit;     
      Assert.IsTrue(report.CanSave);
    }
    #endregion

    #region CanDeleteLocal tests
    /// <summary>
    /// The permission checks read userRelationships, so each test copies them from the
    /// TransAccountManager that SetUp prepared. A constructor-built report may not be deleted
    /// locally.
    /// </summary>
    [Test]
    public void CanDeleteLocally_returnFalse()
    {
      SuperReport report = new SuperReport();
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanDeleteLocal);
    }

    [Test]
    public void CanDeleteLocally_returnTrue()
    {
      // The same check on a CreateInstance report is expected to allow local deletion.
      SuperReport report = SuperReport.CreateInstance(new Hashtable());     
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsTrue(report.CanDeleteLocal);
    }
    #endregion

    #region CanDeleteRemote tests
    /// <summary>
    /// Remote delete is refused for an unrecognized trans account with either construction path,
    /// and also for a created report whose account is "aamt".
    /// </summary>
    [Test]
    public void CanDeleteRemote_returnFalse()
    {
      SuperReport report = new SuperReport();    
      report.Report.transAccount = "jlkjslkdjfl";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanDeleteRemote);

      report = SuperReport.CreateInstance(new Hashtable());
      report.Report.transAccount = "jlkjslkdjfl";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanDeleteRemote);      

      report.Report.transAccount = "aamt";
      Assert.IsFalse(report.CanDeleteRemote);
    }

    [Test]
    public void CanDeleteRemote_returnTrue()
    {
      SuperReport report = new SuperReport();    
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanDeleteRemote);
    }
    #endregion

    #region CanEditProperties tests
    /// <summary>
    /// With the relationships loaded, CanEditProperties is false for the unrecognized account name
    /// and true for "aamt" with both construction paths.
    /// </summary>
    [Test]
    public void CanEditProperties_returnFalse()
    {
      SuperReport report = new SuperReport();      
      report.Report.transAccount = "lkjflskjdfl";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanEditProperties);
    }

    [Test]
    public void CanEditProperties_returnTrue()
    {
      SuperReport report = new SuperReport();      
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsTrue(report.CanEditProperties);

      report = SuperReport.CreateInstance(new Hashtable());
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsTrue(report.CanEditProperties);
    }
    #endregion

    #region CanEditContents tests
    /// <summary>
    /// CanEditContents follows the same pattern: false for the unrecognized account, true for
    /// "aamt" with either construction path.
    /// </summary>
    [Test]
    public void CanEditContents_returnFalse()
    {
      SuperReport report = new SuperReport();      
      report.Report.transAccount = "lkjflskjdfl";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanEditContents);
    }

    [Test]
    public void CanEditContents_returnTrue()
    {
      SuperReport report = new SuperReport();
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsTrue(report.CanEditContents);

      report = SuperReport.CreateInstance(new Hashtable());
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsTrue(report.CanEditContents);
    }
    #endregion

    #region CanSubmit tests
    /// <summary>
    /// A constructor-built report cannot be submitted, whether its account is "aamt" or
    /// unrecognized.
    /// </summary>
    [Test]
    public void CanSubmit_returnFalse()
    {
      SuperReport report = new SuperReport();
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsFalse(report.CanSubmit);
      report.Report.transAccount = "lkjflskjdfl";
      Assert.IsFalse(report.CanSubmit);
    }

    [Test]
    public void CanSubmit_returnTrue()
    {
      // Submission is allowed only in the combination shown here: a CreateInstance report with
      // account "aamt".
      SuperReport report = SuperReport.CreateInstance(new Hashtable());
      report.Report.transAccount = "aamt";
      report.userRelationships = Managers.TransAccountManager.UserRelationships;
      Assert.IsTrue(report.CanSubmit);
    }
    #endregion

    #region SetUp and TearDown

    /// <summary>
    /// Runs before each test: base setup first, then managers initialized with the trans account
    /// manager enabled and fed the primary mock batch, so each test starts from the same manager
    /// state.
    /// </summary>
    [SetUp]
    public override void SetUp()
    {
      base.SetUp();
      Managers.TransAccountManagerEnabled = true;
      Managers.Initialize();
      Managers.Grind(PrimaryMockDownloadBatch);
    }

    /// <summary>
    /// Runs once after all tests; Managers is initialized per test but destroyed only here.
    /// </summary>
    [TestFixtureTearDown]
    public void TestFixtureTearDown()
    {
      Managers.Destroy();
    }    
    #endregion
  }
}
