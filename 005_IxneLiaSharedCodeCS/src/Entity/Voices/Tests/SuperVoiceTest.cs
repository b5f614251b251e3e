/*
 * NUnit fixture checking SuperVoice, the wrapper around a Voice record. It covers properties that
 * turn raw Voice fields into enums and ids, four events, and a local-report list that rejects
 * duplicate and missing ids. It also covers permission flags that combine status with trans
 * account and transcriptionist, and age scoring against two hour thresholds. SetUp initialises
 * Managers with the trans-account manager enabled and grinds the primary mock download batch, so
 * Managers.TransAccountManager.UserRelationships is filled before tests read it; TearDown destroys
 * Managers again. The shared sv is rebuilt for each test with the recording handlers attached, and
 * the received flags are reset so event tests start from false.
 */
using System;

using NUnit.Framework;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Annotations;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture]
	public class SuperVoiceTest: MockDownloadBatchTest
	{
		#region Instance Variables
		/// <summary>
		/// Rebuilt in SetUp and wired to the four recording handlers; StatusProperty,
		/// VoiceIdProperty and PriorityIdProperty declare a local of the same name that hides this
		/// field, so their instance records no events.
		/// </summary>
		private  SuperVoice  sv;
		#endregion

		/// <summary>
		/// Written only by the handlers below and cleared in SetUp, so a true value proves the
		/// event fired during the current test.
		/// </summary>
		private bool receivedChangedEvent = false;
		private bool receivedDeletedEvent = false;
		/// <summary>
		/// Hold the SuperReport carried by the last add or remove event, so tests can check it is
		/// the very instance they passed in.
		/// </summary>
		private SuperReport receivedLocalReportAddedEvent = null;
		private SuperReport receivedLocalReportRemovedEvent = null;

		protected void Changed( object sender, EventArgs e )
		{
			receivedChangedEvent = true;
		}

		protected void Deleted( object sender, EventArgs e )
		{
			receivedDeletedEvent = true;
		}

		protected void LocalReportAdded( object sender, SuperVoiceEventArgs e )
		{
			receivedLocalReportAddedEvent = e.SuperReport;
		}

		protected void LocalReportRemoved( object sender, SuperVoiceEventArgs e )
		{
			receivedLocalReportRemovedEvent = e.SuperReport;
		}

		[Test]
		public void StatusProperty()
		{
			// The field is set after construction and the property still reflects it, so Status is
			// not captured in the constructor; the test expects raw status 5 to read as
			// InProgress.
			SuperVoice sv = new SuperVoice( new Voice() );
			sv.Voice.status = 5;
			Assert.AreEqual( SuperVoice.Statuses.InProgress , sv.Status );
		}

		[Test]
		public void VoiceIdProperty()
		{
			SuperVoice sv = new SuperVoice( new Voice() );
			sv.Voice.voiceId = "5";
			Assert.AreEqual( "5" , sv.VoiceId );
		}

		[Test]
		public void PriorityIdProperty()
		{
			SuperVoice sv = new SuperVoice( new Voice() );
			// Priority comes from the string priority field: "0" is expected to give Normal and
			// "1" High.
			sv.Voice.priority = "0";
			Assert.AreEqual( SuperVoice.Priorities.Normal , sv.Priority );
			sv.Voice.priority = "1";
			Assert.AreEqual( SuperVoice.Priorities.High , sv.Priority );
		}

		[Test]
		public void Event_Changed()
		{
			Assert.IsFalse( receivedChangedEvent );
			// OnChanged is called directly to check that raising reaches the handler SetUp
			// attached.
			sv.OnChanged( EventArgs.Empty );
			Assert.IsTrue( receivedChangedEvent );
		}

		[Test]
		public void Event_Deleted()
		{
			Assert.IsFalse( receivedDeletedEvent );
			sv.OnDeleted( EventArgs.Empty );
			Assert.IsTrue( receivedDeletedEvent );
		}

		[Test]
		public void AddLocalReport_WithEvents()
		{
			Report r = new Report();
			r.id = "123";
			SuperReport sr = new SuperReport( r );
			// Adding grows LocalSuperReports by one and raises LocalReportAdded with the same
			// instance.
			sv.AddLocalReport( sr );
			Assert.AreEqual( 1 , sv.LocalSuperReports.Count );
			Assert.AreEqual( sr , receivedLocalReportAddedEvent );
		}

		[Test, ExpectedException( typeof( IdAlreadyExistsException ) )]
		public void AddLocalReport_IdAlreadyExistsTest()
		{
			Report r = new Report();
			r.id = "123";
			SuperReport sr = new SuperReport( r );
			sv.AddLocalReport( sr );
			// The slot is cleared between the adds; the exception the test expects must come from
			// the second add, because id "123" is already present.
			this.receivedLocalReportAddedEvent = null;
			sv.AddLocalReport( sr );
		}

		[Test]
		public void RemoveLocalReport_WithEvents()
		{
			Report r = new Report();
			r.id = "123";
			SuperReport sr = new SuperReport( r );
			sv.AddLocalReport( sr );
			Assert.AreEqual( 1 , sv.LocalSuperReports.Count );
			// RemoveSuperReport is the removal counterpart of AddLocalReport and passes the
			// removed instance in LocalReportRemoved.
			sv.RemoveSuperReport( sr );
			Assert.AreEqual( 0 , sv.LocalSuperReports.Count );
			Assert.AreEqual( sr , receivedLocalReportRemovedEvent );
		}

		[Test, ExpectedException( typeof( IdDoesNotExistException ) )]
		public void RemoveLocalReport_IdNotExistsTest()
		{
			Report r = new Report();
			r.id = "123";
			SuperReport sr = new SuperReport( r );
			// Removing a report that was never added must throw IdDoesNotExistException.
			sv.RemoveSuperReport( sr );
		}

		[Test]
		public void CanSelectAndCreateReport()
		{
			SuperVoice s = new SuperVoice( new Voice() );
			// These relationships exist only because SetUp ground the primary batch into Managers;
			// without that the permission checks below have nothing to match the account against.
			s.userRelationships = Managers.TransAccountManager.UserRelationships;
			s.userId = 2319;
			s.Voice.transcriptionist = new Transcriptionist();
			s.Voice.transcriptionist.id = 2319.ToString(); // same as userId
			s.Voice.transAccount = "aamt";
			s.Voice.worktype = new VoiceWorktype();
			s.Voice.worktype.id = "2043";

			// Statuses 4 and 5 are expected to refuse; 1, 2, 3 and 6 allow while transcriptionist
			// id equals userId and the account is "aamt".
			s.Voice.status = 4;
			Assert.IsFalse( s.CanSelectAndCreateReport );
			s.Voice.status = 5;
			Assert.IsFalse( s.CanSelectAndCreateReport );

			//assigned to user
			s.Voice.status = 1;
			Assert.IsTrue( s.CanSelectAndCreateReport );
			s.Voice.status = 2;
			Assert.IsTrue( s.CanSelectAndCreateReport );
			s.Voice.status = 6;
			Assert.IsTrue( s.CanSelectAndCreateReport );
			s.Voice.status = 3;
			Assert.IsTrue( s.CanSelectAndCreateReport );

			//not assigned to user
			s.Voice.transAccount = "lksjdflkjsd";
			// Only transAccount changed, and status 1 now refuses, so the account is part of the
			// check.
			s.Voice.status = 1;
			Assert.IsFalse( s.CanSelectAndCreateReport );
		}

		[Test]
		public void CanCreateReport()
		{
			SuperVoice s = new SuperVoice( new Voice() );
			s.userRelationships = Managers.TransAccountManager.UserRelationships;
			s.userId = 2319;
			s.Voice.status = 5;
			s.Voice.transcriptionist = new Transcriptionist();
			s.Voice.transcriptionist.id = 2319.ToString(); // same as userId
			s.Voice.transAccount = "iowerlkj";
			// With the unrecognised account even status 5, the one status that allows below,
			// refuses.
			Assert.IsFalse( s.CanCreateReport );

			// With the known account, every status tried except 5 refuses.
			s.Voice.transAccount = "aamt";
			s.Voice.status = 1;
			Assert.IsFalse( s.CanCreateReport );
			s.Voice.status = 4;
			Assert.IsFalse( s.CanCreateReport );
			s.Voice.status = 3;
			Assert.IsFalse( s.CanCreateReport );
			s.Voice.status = 2;
			Assert.IsFalse( s.CanCreateReport );
			s.Voice.status = 6;
			Assert.IsFalse( s.CanCreateReport );

			s.Voice.status = 5;
			// Status 5 with a transcriptionist id unequal to userId refuses, and restoring the
			// match allows, so account, status and transcriptionist must all agree.
			s.Voice.transcriptionist.id = "123456";
			Assert.IsFalse( s.CanCreateReport );
			
			s.Voice.transcriptionist.id = 2319.ToString(); // same as userId
			Assert.IsTrue( s.CanCreateReport );
		}

		[Test]
		public void CanSearchReports()
		{
			SuperVoice s = new SuperVoice( new Voice() );
			s.userRelationships = Managers.TransAccountManager.UserRelationships;
			s.userId = 2319;
			s.Voice.status = 5;
			s.Voice.transcriptionist = new Transcriptionist();
			s.Voice.transcriptionist.id = 2319.ToString(); // same as userId
			s.Voice.transAccount = "iowerlkj";
			// Search is expected only for statuses 3 and 4; with the known account 1, 2, 5 and 6
			// refuse, and the unknown account refuses even before status changes.
			Assert.IsFalse( s.CanSearchReports );

			s.Voice.transAccount = "aamt";
			s.Voice.status = 1;
			Assert.IsFalse( s.CanSearchReports );
			s.Voice.status = 5;
			Assert.IsFalse( s.CanSearchReports );
			s.Voice.status = 2;
			Assert.IsFalse( s.CanSearchReports );
			s.Voice.status = 6;
			Assert.IsFalse( s.CanSearchReports );
			s.Voice.status = 4;
			Assert.IsTrue( s.CanSearchReports );
			s.Voice.status = 3;
			Assert.IsTrue( s.CanSearchReports );
		}

		[Test]
		public void GetRelativeAge()
		{
			// With warning at 48 h and watch at 24 h, results fall in bands: above 2000000 at 50 h
			// and 48 h, between 1000000 and 2000000 at 30 h and 24 h, below 1000000 at 20 h. The
			// 48 h and 24 h cases sit on the thresholds, so they pin which band a boundary age
			// falls in.
			sv.WarningThresholdHours = 48;
			sv.WatchThresholdHours = 24;
			double actual;
			TimeSpan ts = new TimeSpan( 50, 0, 0 ); // 50 hours
			// creationDate is a string made by DateUtil.MakeOracleDateString, and each age is set
			// back from the current clock.
			sv.voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now.Subtract( ts ) );
			actual = sv.GetRelativeAge();
			Assert.IsTrue( actual > 2000000 ); 
			ts = new TimeSpan( 48, 0, 0 ); // 48 hours
			sv.voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now.Subtract( ts ) );
			actual = sv.GetRelativeAge(); 
			Assert.IsTrue( actual > 2000000 ); 
			ts = new TimeSpan( 30, 0, 0 ); // 30 hours
			sv.voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now.Subtract( ts ) );
			actual = sv.GetRelativeAge();
			Assert.IsTrue( actual < 2000000 ); 
			Assert.IsTrue( actual > 1000000 ); 
			ts = new TimeSpan( 24, 0, 0 ); // 24 hours
			sv.voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now.Subtract( ts ) );
			actual = sv.GetRelativeAge(); 
			Assert.IsTrue( actual < 2000000 ); 
			Assert.IsTrue( actual > 1000000 ); 
			ts = new TimeSpan( 20, 0, 0 ); // 20 hours
			sv.voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now.Subtract( ts ) );
			actual = sv.GetRelativeAge();
			Assert.IsTrue( actual < 1000000 ); 
		}

		[Test]
		public void ThresholdStatus_Event_Changed()
		{
			// Creation time is set to now so the computed level is the one for a brand-new voice.
			sv.voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			// Reading ThresholdStatus raises Changed only when the computed level differs from
			// previousThresholdStatus; starting from the level it already computes raises nothing
			// here, and from Watch it does.
			sv.previousThresholdStatus = sv.ThresholdStatus;
			// The flag is reset because the read on the line above may itself have raised Changed.
			this.receivedChangedEvent = false;
			Assert.IsFalse( receivedChangedEvent );
			// the property getter changes the value of ThresholdStatus
			SuperVoice.ThresholdStatuses dummy = sv.ThresholdStatus;
			Assert.IsFalse( receivedChangedEvent );
			sv.previousThresholdStatus = SuperVoice.ThresholdStatuses.Watch;
			dummy = sv.ThresholdStatus;
			Assert.IsTrue( receivedChangedEvent );
		}
	
		[SetUp]
		public override void  SetUp()
		{
			// base.SetUp runs first so PrimaryMockDownloadBatch is available to Grind.
			base.SetUp();
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();
			Managers.Grind( base.PrimaryMockDownloadBatch );
			// GetRelativeAge and ThresholdStatus_Event_Changed write sv.voice fields directly, so
			// they depend on this constructor providing a Voice.
			sv = new SuperVoice();
			this.receivedChangedEvent = false;
			this.receivedDeletedEvent = false;
			this.receivedLocalReportAddedEvent = null;
			this.receivedLocalReportRemovedEvent = null;
			sv.Changed += new SuperVoice.ChangedEventHandler( this.Changed );
			sv.Deleted += new SuperVoice.DeletedEventHandler( this.Deleted );
			sv.LocalReportAdded += new SuperVoice.LocalReportAddedEventHandler( this.LocalReportAdded );
			sv.LocalReportRemoved += new SuperVoice.LocalReportRemovedEventHandler( this.LocalReportRemoved );
		}

		[TearDown]
		public void TearDown()
		{
			// Runs after each test to pair with the Initialize in SetUp, so every test starts
			// Managers afresh.
			Managers.Destroy();
		}

	}
}
