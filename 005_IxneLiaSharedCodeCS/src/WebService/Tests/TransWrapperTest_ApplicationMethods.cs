/*
 * Runs NUnit tests that drive the application-level calls of the TransWrapper client against a
 * live service. Nearly every test signs in through tw.Authenticate, then makes one or more calls;
 * many make no assertion after the call, so they pass whenever the call returns without throwing.
 * Voice tests share the private submitVoice helper, which uploads a dictation file from the test
 * data directory and returns the created Voice, so later calls act on a real voice id. The
 * _InvalidPermissions tests usually create data under a privileged login, then switch to
 * UserNameNoPermission and rely on ExpectedException to require InvalidPermissionsException. The
 * wrapper tw, the account lists and the search criteria objects are inherited fields of the base
 * fixture, and changes made to them here stay on those objects.
 */
using System;
using System.Collections;
using System.IO;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	/// <summary>
	/// Tests the Application related methods in TransWrapper
	/// </summary>
	[TestFixture]
	public class TransWrapperTest_ApplicationMethods : TransWrapperTest
	{
		
		[Test]
		public void GetUserId()
		{
			// Authenticate returns a boolean that is asserted true, so a rejected login fails the
			// test at once instead of surfacing later in a service call; every call in this file
			// passes null as the third argument.
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 
			// The Ixnelia login is expected to report user id 2319, which later tests pass as the
			// reservation target.
			Assert.AreEqual (2319, tw.GetUserId());
		}
		
		/// <summary>
		/// The only checks are the login assertion and that GetUserAccount returns without
		/// throwing; the Account it returns is not examined.
		/// </summary>
		[Test]
		public void GetUserAccount()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 
			Account userAccount = tw.GetUserAccount();
		}
		

		[Test]
		public void GetAutomateTransAccounts()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 
			string [] accounts = tw.GetAutomateTransAccounts();
		}
		
		[Test]
		public void GetUserRelationships()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ));
			UserRelationships rels = tw.GetUserRelationships();
			// Only a non-null UserRelationships is required; its contents are not examined.
			Assert.IsTrue (rels != null);
		}

		[Test]
		public void RefreshUserRelationships()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 
			UserRelationships rels = tw.RefreshUserRelationships();
			// RefreshUserRelationships is held to the same rule as GetUserRelationships: a
			// non-null result.
			Assert.IsTrue (rels != null);
		}
		
		[Test]
		public void SearchAccounts()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 

			AccountSearchCriteria criteria = new AccountSearchCriteria ();
			criteria.firstName = "Jordan";
			criteria.lastName = "T";
			// searchByName is set along with both name fields, and the count check then requires
			// the service to already hold at least one account matching them, so this test depends
			// on existing records.
			criteria.searchByName = true;
			                     			
			ArrayList results = tw.SearchAccounts (criteria);
			Assert.IsTrue (results.Count > 0);
		}
		
		[Test,Category("HardwareTest")]
		public void CreateAccount()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 

			Account a = new Account();
			// The stamp is 14 digits: month, day, four-digit year, then the hour on the 12-hour
			// clock, minutes and seconds; it is appended to the last name so repeated runs submit
			// different names.
			string now = DateTime.Now.ToString ( "MMddyyyyhhmmss" );
			a.firstName = "Bob";
			a.lastName = "TestUser" + now;
			// The username is the first name followed by the last name, so it carries the same
			// stamp.
			a.username = a.firstName + a.lastName;

			Account tempAccount = tw.CreateAccount ( a );
			// Passes when the returned account's accountId has a non-empty text form; a null
			// return fails with a NullReferenceException instead.
			Assert.IsTrue ( tempAccount.accountId.ToString().Length > 0 );

		}

		[Test,Category("HardwareTest")]
		public void CreateReferringAccountAssociation()
		{
			Assert.IsTrue (tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null )); 

			Account a = new Account();
			string now = DateTime.Now.ToString ( "MMddyyyyhhmmss" );
			a.firstName = "Bob";
			a.lastName = "TestUser" + now;
			a.username = a.firstName + a.lastName;
			
			// The account is created with the same timestamped naming as CreateAccount, and the
			// returned Account, not the local one, is passed on to the association call.
			Account newAccount = tw.CreateAccount ( a );

			// A single AccountRouting rule links the new account to the aamt trans account; faxing
			// is disabled even though a fax number is filled in.
			AccountRouting [] rules = new AccountRouting [1];
			rules[0] = new AccountRouting ();
			rules[0].transAccount = "aamt";
			rules[0].faxingEnabled = false;
			rules[0].faxNumber = "5550100123";
			
			// No assertion follows, so the test passes whenever CreateReferringAccountAssociation
			// does not throw.
			tw.CreateReferringAccountAssociation ( newAccount, rules );

		}
		

		
		[Test]
		public void ChangePassword ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			
			// The first call moves testuser from testpassword to newpassword and the second moves
			// it back, so the account ends the test with the password that the next run's first
			// call expects; if a step after the first change fails, the account stays on
			// newpassword.
			bool result = tw.ChangePassword ( "testuser", "testpassword", "newpassword" );
			Assert.IsTrue ( result );

			// We have to reauthenticate because we just changed the password, but this shouldn't really matter if
			// our authentication day list gets reset	
			tw.reAuthenticate();
			result = tw.ChangePassword ( "testuser", "newpassword", "testpassword" );
			Assert.IsTrue ( result );
			
			tw.reAuthenticate();
		}
		
		[Test]
		public void GetPreferredRules ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			PreferredRule [] rules = tw.GetUserPreferredRules ();
		}

		[Test]
		public void GetVoices_noLastModifiedDate ()
		{
			// Uses the manager login, as GetVoicesForVoiceWorktypes does, while the dated
			// GetVoices test uses the UserNameIxnelia login.
			Assert.IsTrue ( tw.Authenticate ( UserNameManager, PasswordManager, null ) );
			// No date string is built here; an empty string is passed where the dated test passes
			// a formatted cutoff.
			IxneLia.SharedCodeCS.Util.KeyedList voices = tw.GetVoices ( "" );

		}

		[Test]
		public void GetVoices_withLastModifiedDate ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			// TimeSpan(7,0,0,0) is seven days with zero hours, minutes and seconds, so the cutoff
			// is exactly one week before the local time of the run; MakeOracleDateString turns it
			// into the string form GetVoices takes.
			DateTime lastModified = DateTime.Now.Subtract ( new TimeSpan (7,0,0,0) );
			IxneLia.SharedCodeCS.Util.KeyedList voices = tw.GetVoices ( DateUtil.MakeOracleDateString ( lastModified ) );

		}
		
		[Test]
		public void GetRevokedVoices()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			DateTime lastModified = DateTime.Now.Subtract ( new TimeSpan (7,0,0,0) );
			// Uses the same one-week cutoff and formatting as the dated GetVoices test, but asks
			// for revoked voices.
			IxneLia.SharedCodeCS.Util.KeyedList voices = tw.GetRevokedVoices ( DateUtil.MakeOracleDateString ( lastModified ) );

		}

		[Test]
		public void GetVoicesForVoiceWorktypes ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameManager, PasswordManager, null ) );
			// voiceWorktypes is a base-fixture field; this call runs under the manager login.
			IxneLia.SharedCodeCS.Util.KeyedList voices = tw.GetVoicesForVoiceWorktypes ( voiceWorktypes );
		}
		
		[Test]
		public void GetVoiceNotesAndHistory_And_InsertVoiceNote ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			// submitVoice uploads a fresh dictation under the current login, so the note and
			// history calls act on a voice created within this test rather than on stored data.
			Voice tempVoice = submitVoice ();
			
			// Insert a voice note
			VoiceNote vn = new VoiceNote();
			vn.noteText = "Testing the voice note incomplete to pool";
			// The note is inserted before the fetch so the voiceNote check below has this note to
			// find.
			tw.InsertVoiceNote ( tempVoice, vn );
			
			Voice retrievedVoice = tw.GetVoiceNotesAndHistory ( tempVoice );
			Assert.IsTrue ( retrievedVoice.voiceNote.Length != 0 );
			// Both the voiceNote and voiceHistory arrays are read from retrievedVoice, the object
			// GetVoiceNotesAndHistory returned, not from tempVoice, and each must be non-empty.
			Assert.IsTrue ( retrievedVoice.voiceHistory.Length != 0 );
			
			Voice [] voices = new Voice [1];
			voices [0] = retrievedVoice;
			// The test ends by completing the retrieved voice; the statuses CompleteVoice returns
			// are not checked here, unlike in VoiceActions.
			tw.CompleteVoice ( voices );
		}

		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void GetVoiceNotesAndHistory_InvalidPermissions ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			// The voice is created under the privileged login first, so it exists when the
			// no-permission login tries to read it.
			Voice tempVoice = submitVoice ();
			
			// The same wrapper is reused with a different login; from here on calls run as
			// UserNameNoPermission, and ExpectedException makes the test pass only if
			// InvalidPermissionsException escapes the method.
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			// If GetVoiceNotesAndHistory returns normally instead of throwing, the method ends
			// without the expected exception and NUnit fails the test.
			Voice retrievedVoice = tw.GetVoiceNotesAndHistory ( tempVoice );
			if(retrievedVoice.archived)
			{
				
			}
		}

		/// <summary>
		/// Walks one voice through a chain of state changes: reserve, select, incomplete to pool,
		/// select, incomplete reserved to self, select, suspend, select, complete, reserve again,
		/// select, complete. Every step must report VOICE_SUCCESS, and the steps must run in this
		/// order because each one acts on the state the previous one left.
		/// </summary>
		[Test]
		public void VoiceActions ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			
			Voice [] voices = new Voice [1];
			voices [0] = tempVoice;

			// Reserves the voice to user 2319, the same id that GetUserId asserts for the Ixnelia
			// login, so the signed-in user is reserving the voice to itself.
			VoiceRequestStatus [] results = tw.ReserveVoice ( voices, 2319 );
			// status is compared as an int, so the enum code is cast to int for the comparison.
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
			
			// Select
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.SelectVoice ( voices );
			// Select steps assert on the last entry of the result array while the other actions
			// assert on index 0, so only the final status SelectVoice reports must be
			// VOICE_SUCCESS.
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [ results.Length - 1 ].status );

			// Incomplete to pool with a voice note
			VoiceNote vn = new VoiceNote();
			vn.noteText = "Testing the voice note incomplete to pool";
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			// The target id here is -1, where the incomplete-and-reserve-to-self step passes 2319;
			// the step heading calls this case incomplete to pool, and the VoiceNote travels with
			// the request.
			results = tw.IncompleteVoice ( voices, -1, vn );
        	Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
        	
			// Select
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.SelectVoice ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [ results.Length - 1 ].status );
        	
			// Incomplete and reserve to self

			vn.noteText = "Testing the voice note incomplete and reserve to self";
			// The VoiceNote object from the pool step is reused with its text replaced; no new
			// note object is made.
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			// 2319 is the same target id as the opening reservation.
			results = tw.IncompleteVoice ( voices, 2319, vn );
        	Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
        	
			// Select
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.SelectVoice ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [ results.Length - 1 ].status );

			// Suspend
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			// Suspend is followed by another select, so a suspended voice is expected to be
			// selectable again.
			results = tw.SuspendVoice ( voices );
        	Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
        	
			// Select
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.SelectVoice ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [ results.Length - 1 ].status );
			
			// Complete
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.CompleteVoice ( voices );
        	Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
        	

			// Reserve again

			voices[0] = tw.GetVoice ( Convert.ToInt32 (tempVoice.voiceId ) );
			// A completed voice is reserved again, then selected and completed a second time, so
			// the chain expects completion to leave the voice reservable.
			results = tw.ReserveVoice ( voices, 2319 );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
			
			// should succeed
			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.SelectVoice ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [ results.Length - 1 ].status );

			voices[0] = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
			results = tw.CompleteVoice ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
		}
		

		/// <summary>
		/// Reads the dictation file AAA 0022.SOLLATRA from the TouchType2 folder under
		/// TestDataDirectory and submits it through submitVoice2, returning the Voice the service
		/// creates. It runs under whichever login is active when called, so callers sign in first.
		/// </summary>
		private Voice submitVoice()
		{
			string path = "";
			string filename = "AAA 0022.SOLLATRA";
			byte [] data = null;
			
			path = Path.Combine ( TestDataDirectory, @"TouchType2" );
			string fullname = Path.Combine ( path, filename );
			data = FileUtil.ReadFile ( fullname );
			
			// Custom voice worktype
			VoiceWorktype vw = new VoiceWorktype ();
			// The worktype and physician ids are both the literal 2043;
			// GetTranscriptionistsThatCanTranscribe uses the same worktype id.
			vw.id = "2043";
		
			// Custom physician id
			Physician phys = new Physician ();
			phys.id = "2043";
			
    		// The voice is submitted on the aamt account, the account most other tests here use;
    		// the last four arguments are fixed string literals.
    		Voice tempVoice = tw.submitVoice2 ( data, "aamt", vw, phys, "0", "01", "", "" );
    		
			return tempVoice;
		}

		[Test]
		public void GetVoiceFile ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
    		VoiceFile tempVoiceFile = tw.GetVoiceFile ( tempVoice );
		}
		
		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void GetVoiceFile_InvalidPermissions ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
    		VoiceFile tempVoiceFile = tw.GetVoiceFile ( tempVoice );
		}
		
		[Test]
		public void SearchVoices()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();

			VoiceSearchCriteria criteria = new VoiceSearchCriteria ();
			// Searching by the id of the voice just submitted must return exactly one voice.
			criteria.voiceId = tempVoice.voiceId;
			Voice [] results = tw.SearchVoices ( criteria );
			Assert.AreEqual ( 1, results.Length );
			
			// Search by date range
			criteria.receivedDateFrom = tempVoice.creationDate;
			// Both ends of the range are the voice's creationDate, so the range covers that single
			// value.
			criteria.receivedDateTo = tempVoice.creationDate;
			// The criteria object accumulates conditions. The voice id stays set when the date
			// range is added, and the transcription id search starts from a fresh criteria
			// object.
			criteria.searchAvailable = true;
			// Only a non-empty result is required here, not exactly one.
			results = tw.SearchVoices ( criteria );
			Assert.IsTrue ( results.Length != 0 );
			
			// Search By Transcription Id
			criteria = new VoiceSearchCriteria ();
			// The transcription id is a fixed literal, not taken from the voice submitted above.
			criteria.transcriptionId = "3867232";
			results = tw.SearchVoices ( criteria );
			// Exactly one match is required for the transcription id.
			Assert.AreEqual ( 1, results.Length );
		}

		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void SearchVoicesByTransId_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			// Here submitVoice runs under the no-permission login, so an
			// InvalidPermissionsException from the upload satisfies the expectation just as one
			// from SearchVoices would.
			Voice tempVoice = submitVoice ();
			VoiceSearchCriteria criteria = new VoiceSearchCriteria ();
			criteria.transcriptionId = "3867232";
			Voice [] results = tw.SearchVoices ( criteria );
		}

		[Test]
		public void UpdateVoice()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			Voice [] voices = new Voice [1];
			voices [0] = tempVoice;
			// UpdateVoices takes the voice array plus four string literals and returns a status
			// array; only the first status is checked.
			VoiceRequestStatus [] results = tw.UpdateVoices ( voices, "1235", "2", "1", "23948928374" );

			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
		}
		
		[Test]
		public void ReturnToPool()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			Voice [] voices = new Voice [1];
			voices [0] = tempVoice;

			// The voice is selected first, then returned to the pool; here the select result is
			// read at index 0, not at the last index as in VoiceActions.
			VoiceRequestStatus [] results = tw.SelectVoice ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
			results = tw.ReturnToPool ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
		}
		
		[Test,Category("HardwareTest")]
		public void ReturnToTelsarix()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			Voice [] voices = new Voice [1];
			voices [0] = tempVoice;

			// The voice is returned straight after submission, with no select step before it.
			VoiceRequestStatus [] results = tw.ReturnToTelsarix ( voices );
			Assert.AreEqual ( (int)VoiceRequestStatus.Code.VOICE_SUCCESS, results [0].status );
		}
		
		[Test]
		public void GetVoice()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			// GetVoice takes an int, so voiceId is converted with Convert.ToInt32, which throws if
			// the id cannot be read as an Int32; the retrieved voice is not examined.
			Voice retrievedVoice = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
		}
		
		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void GetVoice_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Voice tempVoice = submitVoice ();
			
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			// The voice exists because it was made under the privileged login, so only the
			// permission check stands between this call and a result.
			Voice retrievedVoice = tw.GetVoice ( Convert.ToInt32 ( tempVoice.voiceId ) );
		}
		
		[Test]
		public void GetRejectedReports ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			IxneLia.SharedCodeCS.Util.KeyedList rejectedReports = tw.getRejectedReports();
		}

		[Test]
		public void GetPatientReports()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			
			Patient p1 = new Patient ();
			p1.telsarixGlobalPatientId = "377169";

			Patient p2 = new Patient ();
			p2.telsarixGlobalPatientId = "377168";

			Patient [] patients = new Patient [2];

			patients [0] = p1;
			// Each patient carries its global patient id and the aamt account before the array is
			// sent.
			patients [0].transAccount = "aamt";
			patients [1] = p2;
			patients [1].transAccount = "aamt";
			
			// getPatientReports takes the whole array in one call; the result list is not
			// examined.
			ArrayList results = tw.getPatientReports ( patients );
		}
		
		[Test]
		public void SearchReports()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			ReportSearchCriteria criteria = new ReportSearchCriteria ();
			criteria.creationDateFrom = "05/01/2005";
			criteria.creationDateTo = "06/01/2005";
			criteria.searchAccounts = new string [1];
			// searchAccounts is a one-element array holding aamt, and the creation range is two
			// fixed date strings.
			criteria.searchAccounts [0] = "aamt";

			ArrayList results = tw.searchReports ( criteria );
		}
		
		[Test]
		public void GetReportInformation()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Report report = new Report();
			report.globalTelsarixReportId = "6481110";
			// getReportInformation returns a Report that replaces the local one, which held only
			// the global report id; the same number 6481110 also appears in the report file and
			// routing slip tests.
			report = tw.getReportInformation ( report );
		}
		
		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void GetReportInformation_InvalidPermissions()
		{
			// The report id is a fixed literal, so no setup under a privileged login is needed and
			// the test signs in without permission directly.
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			Report report = new Report();
			report.globalTelsarixReportId = "6481110";
			report = tw.getReportInformation ( report );
		}

		[Test,Category("HardwareTest")]
		public void SubmitReport()
		{
			Assert.Fail ( "Need to get some more information to submit report" );
			Report report = new Report();
			report.transcriptionist = new Transcriptionist();
			report.transcriptionist.id = Convert.ToString ( 2319 );
			report.dictating = new Physician();
			report.dictating.id = "2043";
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void SubmitReport_InvalidPermissions()
		{
			Assert.Fail ( "Need to get some more information to submit report" );
			Report report = new Report();
			report.transcriptionist = new Transcriptionist();
			report.transcriptionist.id = Convert.ToString ( 2319 );
			report.dictating = new Physician();
			report.dictating.id = "2043";
		}
		
		[Test,Category("HardwareTest")]
		public void PurgeTransThread()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Report report = new Report();
			report.transId = "7133794";
			report.transAccount = "aamt";
			// The thread is identified by a fixed transId and the aamt account; no assertion
			// follows.
			tw.PurgeTransThread ( report );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void PurgeTransThread_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			Report report = new Report();
			report.transId = "7133794";
			report.transAccount = "aamt";
			tw.PurgeTransThread ( report );
		}
		
		[Test]
		public void GetReportFile()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			byte [] data = null;
			// getReportFile takes the report id as a number, the account and a format constant
			// from TransWrapper, and returns the file as bytes, which are not examined.
			data = tw.getReportFile ( 6481110, "aamt", TransWrapper.DOCUMENT_FORMAT_WORD );
		}

		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void GetReportFile_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			byte [] data = null;
			data = tw.getReportFile ( 6481110, "aamt", TransWrapper.DOCUMENT_FORMAT_WORD );
		}
		
		[Test]
		public void GetReportsByVoiceId()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			ArrayList result = tw.getReportsByVoiceId ( "198344" );
			// Voice "198344" must already have at least one report for the Ixnelia user.
			Assert.IsTrue ( result.Count > 0 );
		}
		
		/// <summary>
		/// Unlike the other _InvalidPermissions tests, this one has no ExpectedException: the call
		/// must return normally with an empty list, so a thrown exception fails it.
		/// </summary>
		[Test]
		public void GetReportsByVoiceId_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			ArrayList result = tw.getReportsByVoiceId ( "198344" );
			Assert.IsFalse ( result.Count > 0 );
		}

		[Test,Category("HardwareTest")]
		public void InsertReportNote()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			ReportNote rn = new ReportNote();
			rn.note = "Testing the note out";
			Report report = new Report();
			report.transAccount = "aamt";
			report.id = "8060457";
			// InsertReportNote returns a ReportNote, which replaces the local rn.
			rn = tw.InsertReportNote ( report, rn );
		}
		
		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void InsertReportNote_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			ReportNote rn = new ReportNote();
			rn.note = "Testing the note out";
			Report report = new Report();
			report.transAccount = "aamt";
			// This test uses a different report id from the privileged InsertReportNote test.
			report.id = "890813808";
			rn = tw.InsertReportNote ( report, rn );
		}

		[Test]
		public void GetRoutingSlips()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) ); 
			Report report = new Report();
			report.transAccount = "aamt";
			report.id = "6481110";
			report.transId = "6438081";
			// The report is identified by account, id and transId together; the id is the same
			// literal used in GetReportInformation and GetReportFile.
			ArrayList results = tw.getRoutingSlips ( report );
		}
		
		[Test,ExpectedException(typeof(InvalidPermissionsException))]
		public void GetRoutingSlips_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) ); 
			Report report = new Report();
			report.transAccount = "aamt";
			report.id = "6481110";
			report.transId = "6438081";
			ArrayList results = tw.getRoutingSlips ( report );
		}
		
		[Test]
		public void SearchPhysicians()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) ); 
			
			// physicianSearchCriteria is a base-fixture field; transAccounts and physicianType set
			// here stay on it after the test, and physicianType is changed three times on the same
			// object.
			physicianSearchCriteria.transAccounts = accounts;
			physicianSearchCriteria.physicianType = TransWrapper.PHYSICIAN_DICTATING;
			ArrayList physicians = tw.SearchPhysicians ( physicianSearchCriteria );

			physicianSearchCriteria.physicianType = TransWrapper.PHYSICIAN_REFERRING;
			physicians = tw.SearchPhysicians ( physicianSearchCriteria );

			physicianSearchCriteria.physicianType = TransWrapper.PHYSICIAN_BOTH;
			physicians = tw.SearchPhysicians ( physicianSearchCriteria );

			// Only the last search, with PHYSICIAN_BOTH, is checked; the results of the dictating
			// and referring searches are overwritten without being examined.
			Assert.IsTrue ( physicians.Count > 0 );
			
		}
		
		[Test]
		public void SearchReportWorktypes()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) ); 
			// reportWorktypeSearchCriteria is a base-fixture field; only its transAccounts is set
			// here.
			reportWorktypeSearchCriteria.transAccounts = accounts;
			ArrayList results = tw.SearchReportWorktypes ( reportWorktypeSearchCriteria );
		}
		
		[Test]
		public void SearchPatients()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			// patientSearchCriteria is shared with SearchPatientsWithReports, which also sets
			// lastName on the same object.
			patientSearchCriteria.transAccounts = accounts;
			ArrayList results = tw.SearchPatients ( patientSearchCriteria );
		}
		
		[Test]
		public void SearchPatientsWithReports()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			patientSearchCriteria.transAccounts = accounts;
			patientSearchCriteria.lastName = "b";
			// The lastName of b set here stays on the shared criteria after this test.
			ArrayList results = tw.SearchPatientsWithReports ( patientSearchCriteria );
		}
		
		[Test,Category("HardwareTest")]
		public void CreatePatient()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			// patient is a base-fixture field shared by the patient tests; each sets the account
			// and both names before calling createPatient, so those three fields never carry over
			// from another test.
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			Patient results = tw.createPatient ( patient, true );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void CreatePatient_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			Patient results = tw.createPatient ( patient, true );
		}

		[Test,Category("HardwareTest")]
		public void UpdatePatient()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			Patient returned = tw.createPatient ( patient, true );
			
			returned.firstName = "Test2";
			returned.lastName = "Testing2";
			
			// updatePatient is given the Patient returned by createPatient, not the shared patient
			// field, with its names changed.
			tw.updatePatient ( returned );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void UpdatePatient_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			Patient returned = tw.createPatient ( patient, true );
			
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			returned.firstName = "Test2";
			returned.lastName = "Testing2";
			
			tw.updatePatient ( returned );
		}
		
		[Test,Category("HardwareTest")]
		public void GetPatient()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			Patient returned = tw.createPatient ( patient, true );
			
			Patient retrieved = new Patient ();
			// Only the global patient id is copied into a fresh Patient, so getPatient looks the
			// record up by that id; mrn and transAccount of the result must match the created
			// record.
			retrieved.telsarixGlobalPatientId = returned.telsarixGlobalPatientId;
			retrieved = tw.getPatient ( retrieved );
			
			Assert.AreEqual ( retrieved.mrn, returned.mrn );
			Assert.AreEqual ( retrieved.transAccount, returned.transAccount );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void GetPatient_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			Patient returned = tw.createPatient ( patient, true );

			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			Patient retrieved = new Patient ();
			retrieved.telsarixGlobalPatientId = returned.telsarixGlobalPatientId;
			retrieved = tw.getPatient ( retrieved );
			
			Assert.AreEqual ( retrieved.mrn, returned.mrn );
			Assert.AreEqual ( retrieved.transAccount, returned.transAccount );
		}

		[Test,Category("HardwareTest")]
		public void MergeMrn()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			patient.transAccount = "aamt";
			patient.firstName = "Test";
			patient.lastName = "Testing";
			patient.middleName = "";
			// The shared patient object is reused for both creations with its names changed in
			// between; first and second hold the objects createPatient returned.
			Patient first = tw.createPatient ( patient, true );
			patient.firstName = "Test2";
			patient.lastName = "Testing2";
			patient.middleName = "new";
			Patient second = tw.createPatient ( patient, true );

			// Verify failures
			try
			{
				// Each of the three blank arguments, first mrn, second mrn and account in turn,
				// must raise NotEnoughInformationException. Assert.Fail throws NUnit's
				// AssertionException, which the catch does not match, so a call that returns
				// normally fails the test.
				tw.mergePatientMrn ( "", second.mrn, "aamt" );
				Assert.Fail ( "This should have thrown an NotEnoughInformationException" );
			}
			catch ( NotEnoughInformationException )
			{
				
			}
			
			try
			{
				tw.mergePatientMrn ( first.mrn, "", "aamt" );
				Assert.Fail ( "This should have thrown an NotEnoughInformationException" );
			}
			catch ( NotEnoughInformationException )
			{
				
			}
			
			try
			{
				tw.mergePatientMrn ( first.mrn, second.mrn, "" );
				Assert.Fail ( "This should have thrown an NotEnoughInformationException" );
			}
			catch ( NotEnoughInformationException )
			{
				
			}
			
			// With all three arguments filled in, the merge goes through; afterwards the first
			// patient must be gone and the second must remain.
			tw.mergePatientMrn ( first.mrn, second.mrn, "aamt" );
			try
			{
				// Looking up the first patient must now raise IdDoesNotExistException, so the
				// merge removes the record for the first mrn.
				Patient p1 = tw.getPatient ( first );
				Assert.Fail ( "This should have thrown an IdDoesNotExistException" );
			}
			catch ( IdDoesNotExistException )
			{
				
			}
			
			
			Patient p2 = tw.getPatient ( second );
			// The second patient keeps the middle name it was created with, showing that the
			// record for the second argument is the one that survives.
			Assert.AreEqual ( "new", p2.middleName );
		}

		[Test]
		public void GetReportBatch()
		{
			// This test signs in with the manager login.
			Assert.IsTrue ( tw.Authenticate ( UserNameManager, PasswordManager, null ) );
			
			ReportWorktype [] reportWorktypes = new ReportWorktype [2];
			for ( int i = 0; i < reportWorktypes.Length; i++ )
			{
				reportWorktypes [i] = new ReportWorktype ();
			}
			
			reportWorktypes [0].telsarixGlobalId = "45";
			reportWorktypes [1].telsarixGlobalId = "47";
			
			Physician [] reportDictatingPhysicians = new Physician [2];
			for ( int i = 0; i < reportDictatingPhysicians.Length; i++ )
			{
				reportDictatingPhysicians [i] = new Physician();
			}
			
			reportDictatingPhysicians [0].id = "1";
			reportDictatingPhysicians [1].id = "2043";
			
			Physician [] reportReferringPhysicians = new Physician [2];
			for ( int i = 0; i < reportReferringPhysicians.Length; i++ )
			{
				reportReferringPhysicians [i] = new Physician();
			}
			
			reportReferringPhysicians [0].id = "1";
			reportReferringPhysicians [1].id = "2";

			DateTime searchBeginDate = DateTime.Now.Subtract ( new TimeSpan (7,0,0,0) );
			// ToShortDateString uses the current culture's short date pattern, so the string sent
			// in the criteria depends on the machine's regional settings.
			string searchBeginCreationDate
                  = searchBeginDate.ToShortDateString();
			
			ReportSearchCriteria rsc = new ReportSearchCriteria ();
			rsc.searchReport = new Report ();
			rsc.searchAccounts = accounts;
			// searchReport carries only the begin creation date; all five report-kind flags are
			// true and all four status fields are set to on.
			rsc.searchClinicalReports = true;
			rsc.searchDictatingReports = true;
			rsc.searchReferringReports = true;
			rsc.searchMRReports = true;
			rsc.searchTranscriptionistReports = true;
			rsc.searchReport.searchBeginCreationDate = searchBeginCreationDate;
			rsc.signedSearchStatus = "on";
			rsc.unsignedSearchStatus = "on";
			rsc.rejectedSearchStatus = "on";
			rsc.incompleteSearchStatus = "on";
			
			ResultsetHolder rsHolder = null;
			rsHolder = tw.lookupReports ( rsc );
			// The array is sized from totalRecords and filled by casting each entry of contents to
			// Report; if contents holds fewer entries or an entry is not a Report, the loop
			// throws, and with zero records an empty array goes to getReportBatch.
			Report [] reports = new Report [rsHolder.totalRecords];
			
			for( int i = 0; i < rsHolder.totalRecords; i++ )
			{
				reports[i] = ( Report ) rsHolder.contents [i];
			}
			
			// getReportBatch returns the whole batch as one byte array, which FileUtil.WriteFile
			// writes to the path in fname; both arguments are passed by ref.
			byte [] batchReports = tw.getReportBatch ( reports );
			string fname = "D:\\batchReports.zip";
			FileUtil.WriteFile(ref fname, ref batchReports);
		}
		
		

		[Test]
		public void SubmitAdt()
		{
			IniFile ini = new IniFile();
			// Credentials come from the InterfaceLogin section of TestConstants.ini under
			// TestDataDirectory, not from the base-fixture user names.
			ini.filePath = Path.Combine ( TestDataDirectory, @"TestConstants.ini" );
			
			// Authenticate
			Assert.IsTrue ( tw.Authenticate ( 
					ini.getIniParameter ( "InterfaceLogin", "Username"),
					ini.getIniParameter ( "InterfaceLogin", "Password"),
					null ) );
					
			// Two ADT files are sent, one delimited and one fixed width, each with its own numeric
			// first argument; there is no assertion, so the test passes when neither call throws.
			byte [] adt = FileUtil.ReadFile ( Path.Combine ( TestDataDirectory,
					 @"sharedcodecs\javelin\Edgemed-ADT^A08.txt") );
			// Submit Delimited
			tw.SubmitADT ( 81, adt );
			adt = FileUtil.ReadFile ( Path.Combine ( TestDataDirectory,
					 @"sharedcodecs\javelin\FixedWidth-ADT.txt") );
			// Submit Fixed Width
			tw.SubmitADT ( 1061, adt );
		}

		[Test]
		public void GetTemplates_and_GetTemplate ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			// account is a base-fixture field. The length check runs before templates[0] is read,
			// so an empty list fails the assertion instead of raising an index error; the first
			// template's file must then come back with some bytes.
			Template[] templates = tw.getTemplates ( account, true );
			Assert.IsTrue ( templates.Length != 0 );
			Assert.IsTrue(tw.getTemplate ( account, 
			                      templates[0].filename, true ).bytes.Length != 0, "Make sure we have some bytes");
		}

		[Test]
		public void GetManagedTranscriptionists ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Transcriptionist [] transcriptionists = tw.GetManagedTranscriptionists();
		}
		
		[Test]
		public void GetTranscriptionistsThatCanTranscribe()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			VoiceWorktype voiceWorktype = new VoiceWorktype();
			voiceWorktype.id = "2043";
			
			// The worktype id 2043 matches the one submitVoice uses.
			Transcriptionist [] transcriptionists = tw.GetTranscriptionistsThatCanTranscribe ( voiceWorktype );
		}

		[Test]
		public void GetTransAccountSettings ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			ArrayList settings = tw.getTransAccountSettings ( "aamt" );
		}
		
		[Test]
		public void GetManagedVoiceWorktypeDelayedStats ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			VoiceWorktype [] delayedStats = tw.GetManagedVoiceWorktypeDelayedStats ();
		}

		[Test]
		public void SearchOrders()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );			
			OrderSearchCriteria searchCriteria = new OrderSearchCriteria ();
			searchCriteria.transAccount = "aamt";
			searchCriteria.patientMrn= "01";
			searchCriteria.dateOfServiceFrom = "03/01/2002";
			searchCriteria.dateOfServiceTo = "03/30/2002";
			// Orders are searched by account, patient mrn 01 and a date-of-service range; the
			// result list is not examined.
			ArrayList orders = tw.searchOrders ( searchCriteria );
		}

		[Test,Category("HardwareTest")]
		public void CreateOrder()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			// createOrder returns an Order that replaces the local one; the later order tests use
			// the returned object, whose fields, such as the global order id, come from the
			// service.
			order = tw.createOrder ( order );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void CreateOrder_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
		}
		
		[Test,Category("HardwareTest")]
		public void UpdateOrder()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
			
			order.dateOfService = "01/01/2005";
			order.assignedBed = "testBed";
			order.assignedFloor = "testFloor";
			
			// updateOrder is given the returned order with its date of service, bed and floor
			// changed.
			tw.updateOrder ( order );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void UpdateOrder_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
			
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			order.dateOfService = "01/01/2005";
			order.assignedBed = "testBed";
			order.assignedFloor = "testFloor";
			
			tw.updateOrder ( order );
		}

		[Test,Category("HardwareTest")]
		public void GetOrder()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
			
			Order retrievedOrder = new Order ();
			// Only the global order id is copied into a fresh Order; id and transAccount of the
			// fetched order must match the created one.
			retrievedOrder.telsarixGlobalOrderId = order.telsarixGlobalOrderId;
			retrievedOrder = tw.getOrder ( retrievedOrder );
			
			Assert.AreEqual ( order.id, retrievedOrder.id );
			Assert.AreEqual ( order.transAccount, retrievedOrder.transAccount );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void GetOrder_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
			
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			Order retrievedOrder = new Order ();
			retrievedOrder.telsarixGlobalOrderId = order.telsarixGlobalOrderId;
			retrievedOrder = tw.getOrder ( retrievedOrder );
			
			Assert.AreEqual ( order.id, retrievedOrder.id );
			Assert.AreEqual ( order.transAccount, retrievedOrder.transAccount );
		}

		[Test,Category("HardwareTest")]
		public void CreateOrderRoutingSlips()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
			
			RoutingSlip [] routingSlips = new RoutingSlip [2];
			routingSlips [0] = new RoutingSlip ();
			routingSlips [0].physician = new Physician();
			routingSlips [0].physician.id = "1";
			
			routingSlips [1] = new RoutingSlip ();
			routingSlips [1].physician = new Physician();
			routingSlips [1].physician.id = "2";

			// Two routing slips naming physicians 1 and 2 are attached to the order returned by
			// createOrder.
			tw.createOrderRoutingSlips ( routingSlips, order );
		}

		[Test,Category("HardwareTest"),ExpectedException(typeof(InvalidPermissionsException))]
		public void CreateOrderRoutingSlips_InvalidPermissions()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			order.transAccount = "aamt";
			order.patient = new Patient();
			order.patient.mrn = "01";
			order = tw.createOrder ( order );
			
			Assert.IsTrue ( tw.Authenticate ( UserNameNoPermission, PasswordNoPermission, null ) );
			RoutingSlip [] routingSlips = new RoutingSlip [2];
			routingSlips [0] = new RoutingSlip ();
			routingSlips [0].physician = new Physician();
			routingSlips [0].physician.id = "1";
			
			routingSlips [1] = new RoutingSlip ();
			routingSlips [1].physician = new Physician();
			routingSlips [1].physician.id = "2";

			tw.createOrderRoutingSlips ( routingSlips, order );
		}

		[Test]
		public void getOrderRoutingSlips()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );

			Order order = new Order ();
			// Routing slips are read for a fixed order id on aamt, not for an order created here.
			order.id = "4162";
			order.transAccount = "aamt";
			ArrayList routingSlips = tw.getOrderRoutingSlips ( order );
		}

		[Test]
		public void getAnnouncements ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			ArrayList results = tw.getAnnouncements ();
		}

		[Test]
		public void getMyProductivity ()
		{
			Assert.IsTrue ( tw.Authenticate ( UserNameIxnelia, PasswordIxnelia, null ) );
			ProductivitySearchCriteria criteria = new ProductivitySearchCriteria ();
			criteria.beginSearchDate = "07/01/2006";
			criteria.endSearchDate = "10/01/2006";
			// groupingType is an int and charsPerLine a string; the date range and these values
			// are fixed literals.
			criteria.groupingType = 0;
			criteria.charsPerLine = "65";
			// The local accounts array hides the base fixture's accounts field inside this method;
			// both entries are default-constructed TransAccount objects with no fields set.
			TransAccount [] accounts = new TransAccount [2];
			TransAccount ta1 = new TransAccount();
			TransAccount ta2 = new TransAccount ();
			accounts [0] = ta1;
			accounts [1] = ta2;
			criteria.transAccounts = accounts;
			
			// getMyProductivity returns its result as a single string, which is not examined.
			string results = tw.getMyProductivity ( criteria );
		}
	}
}
