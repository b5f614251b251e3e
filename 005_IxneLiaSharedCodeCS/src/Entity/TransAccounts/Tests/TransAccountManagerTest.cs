/*
 * Exercises TransAccountManager through NUnit. Before every test, a fresh manager and a fresh
 * UserRelationships fixture are built; the tests feed that fixture to the manager's add, prune,
 * link and filter methods and assert on the resulting transAccounts and userRelationships
 * collections. The fixture spans five roles: clinical holds aamt and demo2, transcription manager
 * holds aamt and demo, and the rest are empty, so three distinct account names result. Tests that
 * call Managers.Authenticate build asynchronous request handlers, run them with DoCall and read
 * Result afterwards. Managers is initialized once per fixture with the trans account manager
 * enabled, and destroyed at the end.
 */
using System;
using System.Collections;

using IxneLia.SharedCodeCS.Auth;
using IxneLia.SharedCodeCS.Controller;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.Worktypes;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Util.Tests;
using IxneLia.SharedCodeCS.Enumerations;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.TransAccounts.Tests
{
  /// <summary>
  /// SetUp and TestFixtureSetUp are overridden below and call the MockDownloadBatchTest versions
  /// first; TemporaryDirectory and the UserNameIxnelia/PasswordIxnelia credentials are inherited
  /// from that base.
  /// </summary>
  [TestFixture]
  public class TransAccountManagerTest : MockDownloadBatchTest
  {
    #region Constructors

    public TransAccountManagerTest() { }

    #endregion Constructors

    #region Methods

    /// <summary>
    /// Runs the BuildSuperUserRelationships test body directly, so it passes or fails exactly as
    /// that test does.
    /// </summary>
    [Test]
    public void CreateUserRelationships()
    {
			BuildSuperUserRelationships();
    }

		[Test]
		public void AddMissingTransAccounts()
		{
			// Right after Initialize in SetUp the manager holds no accounts, which every later
			// count in these tests relies on.
			Assert.AreEqual(0, tam.transAccounts.Count);
			tam.AddMissingTransAccounts(testURS);
			// 3 comes from aamt and demo2 in clinical plus demo in transcription manager; aamt
			// appears in both roles but is held once.
			Assert.AreEqual(3, tam.transAccounts.Count);
		}

    [Test]
    public void AddMissingTransAccounts_OneMissing()
    {
      // Seeds the three fixture accounts first, so the second call must leave them alone and add
      // only the new name.
      tam.AddMissingTransAccounts(testURS);
			Assert.AreEqual(3, tam.transAccounts.Count);

			// Replaces the medical record manager's empty array with one account, aamt2, which no
			// other role holds.
			testURS.medicalRecordManagerUR.transAccounts = testURS.medicalRecordManagerUR.transAccounts = new TransAccount[1];
			testURS.medicalRecordManagerUR.transAccounts[0] = new TransAccount();
			testURS.medicalRecordManagerUR.transAccounts[0].name = "aamt2";
			testURS.medicalRecordManagerUR.transAccounts[0].description = "Developer Practice, MD PA";
			testURS.medicalRecordManagerUR.transAccounts[0].owningOrganization = new Organization();
			testURS.medicalRecordManagerUR.transAccounts[0].owningOrganization.id = "4004";
			testURS.medicalRecordManagerUR.transAccounts[0].owningOrganization.name = "Demo Developers MD, PA";
			testURS.medicalRecordManagerUR.transAccounts[0].owningOrganization.description = "Developer use ONLY";
			tam.AddMissingTransAccounts(testURS);

      // 3 existing plus aamt2 gives 4, showing that repeated calls add only names not already
      // present.
      Assert.AreEqual(4, tam.transAccounts.Count);
    }

    [Test]
    public void PruneDeletedTransAccounts()
    {
			// Pruning a manager that holds nothing leaves zero rather than throwing.
			tam.PruneDeletedTransAccounts(testURS);
			Assert.AreEqual(0, tam.transAccounts.Count);
    }

		[Test]
		public void PruneDeletedTransAccounts_RemoveAll()
		{
			tam.AddMissingTransAccounts(testURS);
			Assert.AreEqual(3, tam.transAccounts.Count);

			// With all five role arrays emptied no role refers to any held account, so pruning
			// must drop all three.
			testURS.clinicalUR.transAccounts = new TransAccount[0];
			testURS.dictatingUR.transAccounts = new TransAccount[0];
			testURS.medicalRecordManagerUR.transAccounts = new TransAccount[0];
			testURS.transcriptionistUR.transAccounts = new TransAccount[0];
			testURS.transcriptionManagerUR.transAccounts = new TransAccount[0];
			tam.PruneDeletedTransAccounts(testURS);

			Assert.AreEqual(0, tam.transAccounts.Count);
		}

		[Test]
		public void LinkUserRelationshipsToTransAccounts()
		{
			tam.AddMissingTransAccounts(testURS);
			Assert.AreEqual(3, tam.transAccounts.Count);

			// Linking needs the accounts added first; the asserts check that each role's map is
			// keyed by account name, with transcriptionManagerUR surfacing as
			// TranscriptionistManager.
			tam.LinkUserRelationshipsToTransAccounts(testURS);
			Assert.IsTrue(tam.userRelationships.Clinical.transAccounts.ContainsKey("aamt"));
			Assert.IsTrue(tam.userRelationships.Clinical.transAccounts.ContainsKey("demo2"));
			Assert.IsTrue(tam.userRelationships.TranscriptionistManager.transAccounts.ContainsKey("aamt"));
			Assert.IsTrue(tam.userRelationships.TranscriptionistManager.transAccounts.ContainsKey("demo"));
		}

		[Test]
		public void BuildDistinctTransAccountList()
		{
			// Works straight from the relationships, without a prior AddMissingTransAccounts call,
			// and still yields the three distinct names.
			KeyedList kl = tam.BuildDistinctTransAccountList(testURS);
			Assert.IsTrue(kl.Count == 3);
		}

		[Test]
		public void BuildSuperUserRelationships()
		{
			// ValidSuperUserRelationships below checks that every per-role voice worktype id
			// carries over; with SetUp data only the manager role has ids, 74 and 75.
			SuperUserRelationships surs = tam.BuildSuperUserRelationships(testURS);
			Assert.IsTrue(ValidSuperUserRelationships(surs, testURS));
		}

		[Test]
		public void AddTransAccount()
		{
			// testSTA only holds the expected name for the comparison below.
			testSTA.TransAccount.name = "aamt";
			SuperTransAccount sta = null;
			sta = tam.AddTransAccount("aamt");

			Assert.AreEqual(testSTA.TransAccount.name, sta.TransAccount.name);
			// Templates, DictatingPhysicians and ReportWorktypes must each point back to this same
			// SuperTransAccount instance, and the template directory must already be set on
			// creation.
			Assert.AreSame(sta, sta.Templates.TransAccount);
			Assert.AreSame(sta, sta.DictatingPhysicians.TransAccount);
			Assert.AreSame(sta, sta.ReportWorktypes.TransAccount);
			Assert.IsNotNull(sta.Templates.TemplateDirectory);
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void AddTransAccount_AlreadyExists()
		{
			SuperTransAccount sta = null;
			// Adding a name that is already held throws ApplicationException on the second call.
			sta = tam.AddTransAccount("aamt");
			sta = tam.AddTransAccount("aamt");
		}

		[Test]
		public void RemoveTransAccount()
		{
			SuperTransAccount sta = null;
			sta = tam.AddTransAccount("aamt");

			SuperTransAccount removedSta = null;
			// Removal returns the removed SuperTransAccount, so its name can be compared with the
			// one added.
			removedSta = tam.RemoveTransAccount("aamt");
			Assert.AreEqual(sta.TransAccount.name, removedSta.TransAccount.name);
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void RemoveTransAccount_DoesNotExist()
		{
			// Removing a name never added throws ApplicationException.
			tam.RemoveTransAccount("aamt");
		}

		[Test]
		[ExpectedException(typeof(NotEnoughInformationException))]
		public void CreateReferringAccountAssociation()
		{
			// Authenticates first because this request handler goes to the service.
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			AsynchRequestHandlerCreateReferringAccountAssociation ar;
			Account acctRef = null;
			AccountRouting[] routings = null;
			// With both the account and the routings null the test expects
			// NotEnoughInformationException; it passes whether building or running the request
			// throws it.
			ar = tam.CreateReferringAccountAssociation(acctRef, routings);
			ar.DoCall();
		}

		[Test]
		public void SearchAccounts()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			AsynchRequestHandlerSearchAccounts ar;
			AccountSearchCriteria csc = new AccountSearchCriteria();
			// The asserted count must equal maxRows exactly, so the service side needs at least
			// five accounts to return.
			csc.maxRows = 5;

			ar = tam.SearchAccounts(csc);
			ar.DoCall();

			// Result is untyped, hence the cast to Account.
			Assert.IsNotNull(((Account)ar.Result[0]).firstName);
			Assert.AreEqual(5, ar.Result.Count);
		}

		[Test]
		public void CreateAccount()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			AsynchRequestHandlerCreateAccount ar;
			Account a = new Account();
			a.firstName = "Bob";
			a.lastName = "Marley";
			ar = tam.CreateAccount(a);
			ar.DoCall();
			// creationDate is filled in by running the call, so a non-null value shows the
			// creation round trip completed.
			Assert.IsNotNull(ar.Result.creationDate);
		}

		[Test]
		public void GetTransAccount()
		{
			SuperTransAccount sta = null;
			sta = tam.AddTransAccount("aamt");
			// Lookup by name returns the entry added just before it.
			sta = tam.GetTransAccount("aamt");

			Assert.AreEqual("aamt", sta.TransAccount.name);
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void GetTransAccount_NotExists()
		{
			SuperTransAccount sta = null;
			// Looking up an unknown name throws ApplicationException instead of returning null.
			sta = tam.GetTransAccount("aamt");
		}

		[Test]
		public void GetTransAccounts_Manager()
		{
			tam.AddMissingTransAccounts(testURS);
			Assert.AreEqual(3, tam.transAccounts.Count);

			tam.LinkUserRelationshipsToTransAccounts(testURS);
			Assert.IsTrue(tam.userRelationships.TranscriptionistManager.transAccounts.ContainsKey("aamt"));
			Assert.IsTrue(tam.userRelationships.TranscriptionistManager.transAccounts.ContainsKey("demo"));

			// The Manager filter yields the two transcription manager accounts, aamt and demo.
			KeyedList filteredKl = tam.GetTransAccounts(RoleFilter.Manager);
			Assert.IsTrue(filteredKl.Contains("aamt"));
			Assert.IsTrue(filteredKl.Contains("demo"));
		}

		[Test]
		public void GetTransAccounts_TranscriptionistAndManager()
		{
			// Gives the transcriptionist role aamt2 and demo2; demo2 is already in clinical, so
			// only aamt2 is new and the held count goes from 3 to 4.
			testURS.transcriptionistUR.transAccounts = new TransAccount[2];
			testURS.transcriptionistUR.transAccounts[0] = new TransAccount();
			testURS.transcriptionistUR.transAccounts[0].name = "aamt2";
			testURS.transcriptionistUR.transAccounts[0].description = "Developer Practice, MD PA";
			testURS.transcriptionistUR.transAccounts[0].owningOrganization = new Organization();
			testURS.transcriptionistUR.transAccounts[0].owningOrganization.id = "4004";
			testURS.transcriptionistUR.transAccounts[0].owningOrganization.name = "Demo Developers MD, PA";
			testURS.transcriptionistUR.transAccounts[0].owningOrganization.description = "Developer use ONLY";
			testURS.transcriptionistUR.transAccounts[1] = new TransAccount();
			testURS.transcriptionistUR.transAccounts[1].name = "demo2";
			testURS.transcriptionistUR.transAccounts[1].description = "Demo Developer Practice, MD PA";
			testURS.transcriptionistUR.transAccounts[1].owningOrganization = new Organization();
			testURS.transcriptionistUR.transAccounts[1].owningOrganization.id = "4004";
			testURS.transcriptionistUR.transAccounts[1].owningOrganization.name = "Demo Developers MD, PA";
			testURS.transcriptionistUR.transAccounts[1].owningOrganization.description = "Developer use ONLY";

			tam.AddMissingTransAccounts(testURS);
			Assert.AreEqual(4, tam.transAccounts.Count);

			tam.LinkUserRelationshipsToTransAccounts(testURS);
			Assert.IsTrue(tam.userRelationships.Transcriptionist.transAccounts.ContainsKey("aamt2"));
			Assert.IsTrue(tam.userRelationships.Transcriptionist.transAccounts.ContainsKey("demo2"));

			// The combined filter returns the union of transcriptionist and manager accounts
			// without duplicates, and the asserts expect ascending name order: aamt, aamt2, demo,
			// demo2.
			KeyedList filteredKl = tam.GetTransAccounts(RoleFilter.TranscriptionistAndManager);
			Assert.IsTrue(filteredKl.Contains("aamt"));
			Assert.IsTrue(filteredKl.Contains("demo"));
			Assert.IsTrue(filteredKl.Contains("aamt2"));
			Assert.IsTrue(filteredKl.Contains("demo2"));
			Assert.AreEqual("aamt", ((SuperTransAccount)filteredKl[0]).TransAccount.name);
			Assert.AreEqual("aamt2", ((SuperTransAccount)filteredKl[1]).TransAccount.name);
			Assert.AreEqual("demo", ((SuperTransAccount)filteredKl[2]).TransAccount.name);
			Assert.AreEqual("demo2", ((SuperTransAccount)filteredKl[3]).TransAccount.name);
		}

		[Test]
		public void GetTransAccounts_Transcriptionist()
		{
			// Same setup as the combined case; here the filter is narrowed to the transcriptionist
			// role.
			testURS.transcriptionistUR.transAccounts = new TransAccount[2];
			testURS.transcriptionistUR.transAccounts[0] = new TransAccount();
			testURS.transcriptionistUR.transAccounts[0].name = "aamt2";
			testURS.transcriptionistUR.transAccounts[0].description = "Developer Practice, MD PA";
			testURS.transcriptionistUR.transAccounts[0].owningOrganization = new Organization();
			testURS.transcriptionistUR.transAccounts[0].owningOrganization.id = "4004";
			testURS.transcriptionistUR.transAccounts[0].owningOrganization.name = "Demo Developers MD, PA";
			testURS.transcriptionistUR.transAccounts[0].owningOrganization.description = "Developer use ONLY";
			testURS.transcriptionistUR.transAccounts[1] = new TransAccount();
			testURS.transcriptionistUR.transAccounts[1].name = "demo2";
			testURS.transcriptionistUR.transAccounts[1].description = "Demo Developer Practice, MD PA";
			testURS.transcriptionistUR.transAccounts[1].owningOrganization = new Organization();
			testURS.transcriptionistUR.transAccounts[1].owningOrganization.id = "4004";
			testURS.transcriptionistUR.transAccounts[1].owningOrganization.name = "Demo Developers MD, PA";
			testURS.transcriptionistUR.transAccounts[1].owningOrganization.description = "Developer use ONLY";

			tam.AddMissingTransAccounts(testURS);
			Assert.AreEqual(4, tam.transAccounts.Count);

			tam.LinkUserRelationshipsToTransAccounts(testURS);
			Assert.IsTrue(tam.userRelationships.Transcriptionist.transAccounts.ContainsKey("aamt2"));
			Assert.IsTrue(tam.userRelationships.Transcriptionist.transAccounts.ContainsKey("demo2"));

			// The asserts check membership of aamt2 and demo2 only, not the count.
			KeyedList filteredKl = tam.GetTransAccounts(RoleFilter.Transcriptionist);
			Assert.IsTrue(filteredKl.Contains("aamt2"));
			Assert.IsTrue(filteredKl.Contains("demo2"));
		}

		[Test]
		public void GetDictatingPhysicians()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			AsynchRequestHandlerGetDictatingPhysicians ar;
			TransAccount[] acct = new TransAccount[1];
			acct[0] = new TransAccount();
			acct[0].name = "aamt";
			// Runs once with the flag true and once with it false; in both modes every returned
			// SuperPhysician must carry non-null faxNumbers, routingCodes and transAccounts.
			ar = tam.GetDictatingPhysicians(acct, true);
			ar.DoCall();
			ArrayList results = ar.Result;
			Assert.IsNotNull(results);
			foreach (SuperPhysician sp in results )
			{
				Assert.IsNotNull(sp.faxNumbers);
				Assert.IsNotNull(sp.routingCodes);
				Assert.IsNotNull(sp.transAccounts);
			}
			ar = tam.GetDictatingPhysicians(acct, false);
			ar.DoCall();
			results = ar.Result;
			Assert.IsNotNull(results);
			foreach (SuperPhysician sp in results )
			{
				Assert.IsNotNull(sp.faxNumbers);
				Assert.IsNotNull(sp.routingCodes);
				Assert.IsNotNull(sp.transAccounts);
			}
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void GetDictatingPhysicians_NullTransAccts()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			AsynchRequestHandlerGetDictatingPhysicians ar;
			// A null account array is rejected with ApplicationException; the test passes whether
			// building or running the request throws.
			ar = tam.GetDictatingPhysicians(null, true);
			ar.DoCall();
			ArrayList arr = ar.Result;
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void GetDictatingPhysicians_EmptyTransAccts()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			AsynchRequestHandlerGetDictatingPhysicians ar;
			TransAccount[] acct = new TransAccount[0];
			// An empty array is rejected the same way as null.
			ar = tam.GetDictatingPhysicians(acct, true);
			ar.DoCall();
			ArrayList arr = ar.Result;
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void GetReportWorktypes_NullTransAccts()
		{
			// GetReportWorktypes runs synchronously and rejects null with ApplicationException.
			ArrayList arr = tam.GetReportWorktypes(null);
		}

		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void GetReportWorktypes_EmptyTransAccts()
		{
			TransAccount[] acct = new TransAccount[0];
			// An empty array is rejected like null.
			ArrayList arr = tam.GetReportWorktypes( acct );
		}

		[Test]
		public void GetReportWorktypes()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			TransAccount[] acct = new TransAccount[1];
			acct[0] = new TransAccount();
			acct[0].name = "aamt";
			// Returns a plain ArrayList at once, with no DoCall; the foreach casts each element to
			// ReportWorktype, so any other element type would throw InvalidCastException.
			ArrayList arr = tam.GetReportWorktypes(acct);

			Assert.IsNotNull(arr);
			foreach (ReportWorktype rwt in arr )
			{
				Assert.IsNotNull(rwt);
			}
		}

		[Test]
		public void GetVoiceWorktypes()
		{
			// Clinical gets 74 and 75, dictating gets 64 and 65, and the manager role's 74 and 75
			// are rebuilt with the same demo2 descriptions as clinical.
			testURS.clinicalUR.voiceWorktypes = new VoiceWorktype[2];
			testURS.clinicalUR.voiceWorktypes[0] = new VoiceWorktype();
			testURS.clinicalUR.voiceWorktypes[0].id = "74";
			testURS.clinicalUR.voiceWorktypes[0].description = "Emergency Room - demo2";
			testURS.clinicalUR.voiceWorktypes[0].thresholdWarning = "48";
			testURS.clinicalUR.voiceWorktypes[0].thresholdWatch = "24";
			testURS.clinicalUR.voiceWorktypes[1] = new VoiceWorktype();
			testURS.clinicalUR.voiceWorktypes[1].id = "75";
			testURS.clinicalUR.voiceWorktypes[1].description = "OutPatient MRI - demo2";
			testURS.clinicalUR.voiceWorktypes[1].thresholdWarning = "48";
			testURS.clinicalUR.voiceWorktypes[1].thresholdWatch = "24";

			testURS.dictatingUR.voiceWorktypes = new VoiceWorktype[2];
			testURS.dictatingUR.voiceWorktypes[0] = new VoiceWorktype();
			testURS.dictatingUR.voiceWorktypes[0].id = "64";
			testURS.dictatingUR.voiceWorktypes[0].description = "Emergency Room - demo";
			testURS.dictatingUR.voiceWorktypes[0].thresholdWarning = "48";
			testURS.dictatingUR.voiceWorktypes[0].thresholdWatch = "24";
			testURS.dictatingUR.voiceWorktypes[1] = new VoiceWorktype();
			testURS.dictatingUR.voiceWorktypes[1].id = "65";
			testURS.dictatingUR.voiceWorktypes[1].description = "OutPatient MRI - demo";
			testURS.dictatingUR.voiceWorktypes[1].thresholdWarning = "48";
			testURS.dictatingUR.voiceWorktypes[1].thresholdWatch = "24";

			testURS.transcriptionManagerUR.voiceWorktypes = new VoiceWorktype[2];
			testURS.transcriptionManagerUR.voiceWorktypes[0] = new VoiceWorktype();
			testURS.transcriptionManagerUR.voiceWorktypes[0].id = "74";
			testURS.transcriptionManagerUR.voiceWorktypes[0].description = "Emergency Room - demo2";
			testURS.transcriptionManagerUR.voiceWorktypes[0].thresholdWarning = "48";
			testURS.transcriptionManagerUR.voiceWorktypes[0].thresholdWatch = "24";
			testURS.transcriptionManagerUR.voiceWorktypes[1] = new VoiceWorktype();
			testURS.transcriptionManagerUR.voiceWorktypes[1].id = "75";
			testURS.transcriptionManagerUR.voiceWorktypes[1].description = "OutPatient MRI - demo2";
			testURS.transcriptionManagerUR.voiceWorktypes[1].thresholdWarning = "48";
			testURS.transcriptionManagerUR.voiceWorktypes[1].thresholdWatch = "24";

			// CreateUserRelationships must run first because GetVoiceWorktypes reads the
			// relationships it stores.
			tam.CreateUserRelationships(testURS);
			VoiceWorktype[] vwts = tam.GetVoiceWorktypes();

			// Four ids survive from six entries because 74 and 75 occur in both clinical and
			// manager. The expected order 64, 74, 65, 75 is not id order; it matches ascending
			// description: Emergency Room - demo, Emergency Room - demo2, OutPatient MRI - demo,
			// OutPatient MRI - demo2.
			Assert.AreEqual(4, vwts.Length);
			Assert.AreEqual("64", vwts[0].id);
			Assert.AreEqual("74", vwts[1].id);
			Assert.AreEqual("65", vwts[2].id);
			Assert.AreEqual("75", vwts[3].id);
		}

    [Test]
    public void IPersistable()
    {
      // Uses its own manager rather than the SetUp one, and never calls Initialize on it.
      TransAccountManager tam2 = new TransAccountManager();

			DownloadBatch db = new DownloadBatch();
			db.userRelationships = testURS;

			// Grind is handed a DownloadBatch that carries only testURS.
			tam2.Grind(db);

      // temp and temp2 are the same path, so the save writes where the load read from; there are
      // no assertions, so the test passes if no call throws.
      string temp =
        System.IO.Path.Combine(TemporaryDirectory, "TransAccountManager_LoadFromPersistence");

      tam2.LoadFromPersistence(temp);

      string temp2 =
        System.IO.Path.Combine(TemporaryDirectory, "TransAccountManager_LoadFromPersistence");
      tam2.SaveToPersistence(temp2);
    }

    [Test]
    public void Manager()
    {
      TransAccountManager tam2 = null;
      tam2 = new TransAccountManager();

      // Drives the lifecycle in the order Initialize, Start, Destroy; the test passes if none of
      // them throws.
      tam2.Initialize();
      tam2.Start();
      tam2.Destroy();
    }

		/// <summary>
		/// Returns false at the first voice worktype id missing from the matching super role, true
		/// otherwise. It checks containment only, so extra ids in surs still pass. Roles map
		/// dictatingUR to DictatingPhysician, medicalRecordManagerUR to MedicalRecordsManager and
		/// transcriptionManagerUR to TranscriptionistManager. Every role's voiceWorktypes must be
		/// non-null for the foreach loops, which SetUp ensures with empty arrays.
		/// </summary>
		private bool ValidSuperUserRelationships(SuperUserRelationships surs, UserRelationships urs)
		{
			// Ensure the SuperUserRelationships includes all dictated worktypes.
			foreach (VoiceWorktype vwt in urs.clinicalUR.voiceWorktypes)
			{
				if (!surs.Clinical.voiceWorktypes.Contains(vwt.id))
					return false;
			}
			foreach (VoiceWorktype vwt in urs.dictatingUR.voiceWorktypes)
			{
				if (!surs.DictatingPhysician.voiceWorktypes.Contains(vwt.id))
					return false;
			}
			foreach (VoiceWorktype vwt in urs.medicalRecordManagerUR.voiceWorktypes)
			{
				if (!surs.MedicalRecordsManager.voiceWorktypes.Contains(vwt.id))
					return false;
			}
			foreach (VoiceWorktype vwt in urs.transcriptionistUR.voiceWorktypes)
			{
				if (!surs.Transcriptionist.voiceWorktypes.Contains(vwt.id))
					return false;
			}
			foreach (VoiceWorktype vwt in urs.transcriptionManagerUR.voiceWorktypes)
			{
				if (!surs.TranscriptionistManager.voiceWorktypes.Contains(vwt.id))
					return false;
			}
			return true;
		}

		[SetUp]
		public override void SetUp()
		{
      // Base setup runs first; then a fresh manager and fixture are built for each test, so one
      // test's additions or array edits never reach another.
      base.SetUp();
      tam = new TransAccountManager();
			tam.Initialize();

			testSTA = new SuperTransAccount();
			testSTA.TransAccount = new TransAccount();

			testURS = new UserRelationships();
      testURS.clinicalUR = new UserRelationship();
      // Roles without data get empty arrays rather than null, so the loops over them simply do
      // nothing.
      testURS.clinicalUR.voiceWorktypes = new VoiceWorktype[0];
			testURS.clinicalUR.transAccounts = new TransAccount[2];
			testURS.clinicalUR.transAccounts[0] = new TransAccount();
			testURS.clinicalUR.transAccounts[0].name = "aamt";
			testURS.clinicalUR.transAccounts[0].description = "Developer Practice, MD PA";
			testURS.clinicalUR.transAccounts[0].owningOrganization = new Organization();
			testURS.clinicalUR.transAccounts[0].owningOrganization.id = "4004";
			testURS.clinicalUR.transAccounts[0].owningOrganization.name = "Demo Developers MD, PA";
			testURS.clinicalUR.transAccounts[0].owningOrganization.description = "Developer use ONLY";
			testURS.clinicalUR.transAccounts[1] = new TransAccount();
			testURS.clinicalUR.transAccounts[1].name = "demo2";
			testURS.clinicalUR.transAccounts[1].description = "Demo Developer Practice, MD PA";
			testURS.clinicalUR.transAccounts[1].owningOrganization = new Organization();
			testURS.clinicalUR.transAccounts[1].owningOrganization.id = "4004";
			testURS.clinicalUR.transAccounts[1].owningOrganization.name = "Demo Developers MD, PA";
			testURS.clinicalUR.transAccounts[1].owningOrganization.description = "Developer use ONLY";

      testURS.dictatingUR = new UserRelationship();
      testURS.dictatingUR.voiceWorktypes = new VoiceWorktype[0];
      testURS.dictatingUR.transAccounts = new TransAccount[0];

      testURS.medicalRecordManagerUR = new UserRelationship();
      testURS.medicalRecordManagerUR.voiceWorktypes = new VoiceWorktype[0];
      testURS.medicalRecordManagerUR.transAccounts = new TransAccount[0];

      testURS.transcriptionistUR = new UserRelationship();
      testURS.transcriptionistUR.voiceWorktypes = new VoiceWorktype[0];
      testURS.transcriptionistUR.transAccounts = new TransAccount[0];

      testURS.transcriptionManagerUR = new UserRelationship();
			// Shares aamt with clinical and adds demo.
			testURS.transcriptionManagerUR.transAccounts = new TransAccount[2];
			testURS.transcriptionManagerUR.transAccounts[0] = new TransAccount();
			testURS.transcriptionManagerUR.transAccounts[0].name = "aamt";
			testURS.transcriptionManagerUR.transAccounts[0].description = "Developer Practice, MD PA";
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization = new Organization();
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization.id = "4004";
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization.name = "Demo Developers MD, PA";
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization.description = "Developer use ONLY";
			testURS.transcriptionManagerUR.transAccounts[1] = new TransAccount();
			testURS.transcriptionManagerUR.transAccounts[1].name = "demo";
			testURS.transcriptionManagerUR.transAccounts[1].description = "Demo Developer Practice, MD PA";
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization = new Organization();
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization.id = "4004";
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization.name = "Demo Developers MD, PA";
			testURS.transcriptionManagerUR.transAccounts[0].owningOrganization.description = "Developer use ONLY";

			// Only this role has voice worktypes in the default fixture, ids 74 and 75.
			testURS.transcriptionManagerUR.voiceWorktypes = new VoiceWorktype[2];
			testURS.transcriptionManagerUR.voiceWorktypes[0] = new VoiceWorktype();
			testURS.transcriptionManagerUR.voiceWorktypes[0].id = "74";
			testURS.transcriptionManagerUR.voiceWorktypes[0].description = "Emergency Room - demo";
			testURS.transcriptionManagerUR.voiceWorktypes[0].thresholdWarning = "48";
			testURS.transcriptionManagerUR.voiceWorktypes[0].thresholdWatch = "24";
			testURS.transcriptionManagerUR.voiceWorktypes[1] = new VoiceWorktype();
			testURS.transcriptionManagerUR.voiceWorktypes[1].id = "75";
			testURS.transcriptionManagerUR.voiceWorktypes[1].description = "OutPatient MRI - demo";
			testURS.transcriptionManagerUR.voiceWorktypes[1].thresholdWarning = "48";
			testURS.transcriptionManagerUR.voiceWorktypes[1].thresholdWatch = "24";
    }

		[TearDown]
		public void TearDown()
		{
		}

		[TestFixtureSetUp]
		public override void TestFixtureSetUp()
		{
			base.TestFixtureSetUp();
			// The flag is set before Managers.Initialize so it is in effect when initialization
			// runs.
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();
		}

		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
			// Shuts down what TestFixtureSetUp initialized, once after all tests.
			Managers.Destroy();
		}

		#endregion Methods

		#region Fields

		/// <summary>
		/// Replaced in every SetUp and already initialized when a test starts.
		/// </summary>
		private TransAccountManager tam = null;
		private SuperTransAccount testSTA = null;
		/// <summary>
		/// Rebuilt in every SetUp; tests overwrite its role arrays freely.
		/// </summary>
		private UserRelationships testURS = null;

		#endregion Fields
  }
}
