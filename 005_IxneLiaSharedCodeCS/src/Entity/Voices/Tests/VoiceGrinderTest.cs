/*
 * NUnit fixture for VoiceGrinder, which keeps a keyed set of SuperVoice objects in Voices and
 * applies download-batch changes to it. The grinder adds or updates voices, raising Changed; it
 * removes them by voice id or by worktype, raising Deleted. It also tracks the greatest modified
 * and revoked timestamps, counts completed voices and links voices to user relationships.
 * Managers, with the voice, trans-account and download managers enabled, is set up once for the
 * fixture and destroyed at its end, while each test gets a new grinder seeded with the update
 * batch's modified voices.
 */
using System;
using System.Collections;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{

	[TestFixture]
	public class VoiceGrinderTest : MockDownloadBatchTest
	{
		#region instance variables

		private VoiceGrinder vg;

		#endregion


		#region unit tests

		[Test]
		public void UpdateVoices()
		{
			// A new grinder starts at DateTime.MinValue; UpdateVoices moving it off that value
			// shows it recorded a timestamp from the batch.
			Assert.AreEqual( DateTime.MinValue, this.vg.ModifiedLastModified );
			this.vg.Voices = this.PrimaryMockDownloadBatch.ModifiedVoices;
			this.vg.UpdateVoices( UpdateMockDownloadBatch, new SuperUserRelationships(), -2 );
			Assert.IsTrue( DateTime.MinValue != this.vg.ModifiedLastModified );
		}

		[Test, ExpectedException(typeof(ApplicationException))]
		public void RememberGreatestModifiedLastModified_EmptyKeyedList()
		{
			// Empty and null lists are both rejected with ApplicationException instead of leaving
			// the stored value as it was.
			this.vg.RememberGreatestModifiedLastModified( new KeyedList() );
		}

		[Test, ExpectedException(typeof(ApplicationException))]
		public void RememberGreatestModifiedLastModified_NullKeyedList()
		{
			this.vg.RememberGreatestModifiedLastModified( null );
		}

		[Test]
		public void RememberGreatestModifiedLastModified()
		{
			KeyedList kl = new KeyedList();
			SuperVoice sv = null;
			Voice v = null;
			
			v = new Voice();
			// Dates are stored as strings from DateTime.ToString, so the grinder has to turn them
			// back into DateTime values to compare them.
			v.lastModifiedDate = new DateTime( 2005, 4, 15 ).ToString();
			sv = new SuperVoice( v );
			kl.Add( 1, sv );

			v = new Voice();
			v.lastModifiedDate = new DateTime( 2005, 6, 15 ).ToString();
			sv = new SuperVoice( v );
			kl.Add( 2, sv );

			v = new Voice();
			v.lastModifiedDate = new DateTime( 2005, 5, 15 ).ToString();
			sv = new SuperVoice( v );
			kl.Add( 3, sv );

			// Entries 4 to 6 have no date, a default SuperVoice and a null value; they must be
			// skipped without throwing, so entry 2 stays the greatest of the three dated entries.
			v = new Voice();
			sv = new SuperVoice( v );
			kl.Add( 4, sv );

			kl.Add( 5, new SuperVoice() );

			kl.Add( 6, null );
			
			this.vg.RememberGreatestModifiedLastModified( kl );
			Assert.AreEqual( new DateTime( 2005, 6, 15 ), this.vg.ModifiedLastModified );
		}

		[Test, ExpectedException(typeof(ApplicationException))]
		public void RememberGreatestRevokedLastModified_EmptyKeyedList()
		{
			this.vg.RememberGreatestRevokedLastModified( new KeyedList() );
		}

		[Test, ExpectedException(typeof(ApplicationException))]
		public void RememberGreatestRevokedLastModified_NullKeyedList()
		{
			this.vg.RememberGreatestRevokedLastModified( null );
		}

		[Test]
		public void RememberGreatestRevokedLastModified()
		{
			KeyedList kl = new KeyedList();
			SuperVoice sv = null;
			Voice v = null;
			
			v = new Voice();
			v.lastRevokedDate = new DateTime( 2005, 4, 15 ).ToString();
			sv = new SuperVoice( v );
			kl.Add( 1, sv );

			v = new Voice();
			v.lastRevokedDate = new DateTime( 2005, 6, 15 ).ToString();
			sv = new SuperVoice( v );
			kl.Add( 2, sv );

			v = new Voice();
			v.lastRevokedDate = new DateTime( 2005, 5, 15 ).ToString();
			sv = new SuperVoice( v );
			kl.Add( 3, sv );

			// Same shape as the modified case, but read from lastRevokedDate and stored in
			// RevokedLastModified.
			v = new Voice();
			sv = new SuperVoice( v );
			kl.Add( 4, sv );

			kl.Add( 5, new SuperVoice() );

			kl.Add( 6, null );
			
			this.vg.RememberGreatestRevokedLastModified( kl );
			Assert.AreEqual( new DateTime( 2005, 6, 15 ), this.vg.RevokedLastModified );
		}

		private bool receivedSuperVoiceDeletedEvent = false;
		protected void SuperVoice_Deleted( object sender, EventArgs e )
		{
			receivedSuperVoiceDeletedEvent = true;
		}

		[Test]
		public void RemoveVoices_Events()
		{
			// The handler goes on the primary batch's instance, which then becomes Voices, so
			// Deleted must fire on the stored object itself.
			SuperVoice sv = (SuperVoice) this.PrimaryMockDownloadBatch.ModifiedVoices[0];
			receivedSuperVoiceDeletedEvent = false;
			sv.Deleted += new SuperVoice.DeletedEventHandler( this.SuperVoice_Deleted );
			this.vg.Voices = PrimaryMockDownloadBatch.ModifiedVoices;
			Assert.IsFalse( this.receivedSuperVoiceDeletedEvent );
			KeyedList kl = new KeyedList();
			kl.Add( sv.VoiceId, sv );
			this.vg.RemoveVoices( kl );
			Assert.IsTrue( this.receivedSuperVoiceDeletedEvent );
		}

		[Test]
		public void RemoveVoices_VoiceIds()
		{
			KeyedList kl = new KeyedList();
			Voice v = null;
			
			v = new Voice();
			v.voiceId = "1";
			kl.Add( "1", new SuperVoice( v ) );

			v = new Voice();
			v.voiceId = "2";
			kl.Add( "2", new SuperVoice( v ) );

			// The return value counts the entries handled; both ids are new, so both are later
			// removed and the list holds two.
			int actual = this.vg.AddOrUpdateVoices( kl );
			Assert.AreEqual( 2, actual ); 
			ArrayList removed = this.vg.RemoveVoices( kl );
			Assert.AreEqual( 2, removed.Count );
		}

		[Test]
		public void RemoveVoices_VoiceIds_VoiceDoesNotExist()
		{
			KeyedList kl = new KeyedList();
			Voice v = null;
			
			v = new Voice();
			v.voiceId = "1";
			kl.Add( "1", new SuperVoice( v ) );

			// Id "1" is not in the seeded Voices, so removal skips it and returns an empty list
			// instead of throwing.
			ArrayList removed = this.vg.RemoveVoices( kl );
			Assert.AreEqual( 0, removed.Count );
		}

		[Test]
		public void RemoveVoices_VoiceWorkTypes()
		{
			KeyedList kl = new KeyedList();
			Voice v = null;
			
			v = new Voice();
			v.voiceId = "1";
			v.worktype = new VoiceWorktype();
			v.worktype.id = "1";
			kl.Add( "1", new SuperVoice( v ) );

			v = new Voice();
			v.voiceId = "2";
			v.worktype = new VoiceWorktype();
			v.worktype.id = "2";
			kl.Add( "2", new SuperVoice( v ) );

			v = new Voice();
			v.voiceId = "3";
			v.worktype = new VoiceWorktype();
			v.worktype.id = "1";
			kl.Add( "3", new SuperVoice( v ) );

			int actual = this.vg.AddOrUpdateVoices( kl );
			Assert.AreEqual( 3, actual ); 
			// Removal by worktype takes every voice whose worktype id matches any listed id: "1"
			// covers voices 1 and 3 and "2" covers voice 2, giving three.
			VoiceWorktype[] voiceWorktypes = new VoiceWorktype[2];
			voiceWorktypes[0] = new VoiceWorktype();
			voiceWorktypes[0].id = "1";
			voiceWorktypes[1] = new VoiceWorktype();
			voiceWorktypes[1].id = "2";
			ArrayList removed = this.vg.RemoveVoices( voiceWorktypes );
			Assert.AreEqual( 3, removed.Count );
		}

		[Test]
		public void AddOrUpdateVoices()
		{
			KeyedList kl = new KeyedList();
			Voice v = null;
			
			v = new Voice();
			v.voiceId = "1";
			kl.Add( "1", new SuperVoice( v ) );

			int actual = this.vg.AddOrUpdateVoices( kl );
			Assert.AreEqual( 1, actual ); 
		}

		private bool receivedSuperVoiceChangedEvent = false;
		protected void SuperVoice_Changed( object sender, EventArgs e )
		{
			receivedSuperVoiceChangedEvent = true;
		}

		[Test]
		public void AddOrUpdateVoices_Events()
		{
			// The update voice at index 1 must share its id with a primary-batch voice, or the
			// lookup gives null; applying the update then finds that entry and raises Changed on
			// it.
			SuperVoice sv_update = (SuperVoice) this.UpdateMockDownloadBatch.ModifiedVoices[1];
			SuperVoice sv = (SuperVoice) this.PrimaryMockDownloadBatch.ModifiedVoices[ sv_update.VoiceId ];
			receivedSuperVoiceChangedEvent = false;
			sv.Changed += new SuperVoice.ChangedEventHandler( this.SuperVoice_Changed );
			this.vg.Voices = PrimaryMockDownloadBatch.ModifiedVoices;
			Assert.IsFalse( this.receivedSuperVoiceChangedEvent );
			this.vg.AddOrUpdateVoices( this.UpdateMockDownloadBatch.ModifiedVoices );
			Assert.IsTrue( this.receivedSuperVoiceChangedEvent );
		}

		[Test]
		public void GetCompletedVoices()
		{
			int expected = 0;
			// The expected count is taken from Voices itself, so the test holds for whatever the
			// seeded batch contains, zero included.
			ICollection hat = vg.Voices.Values;
			foreach ( SuperVoice sv in hat )
				if ( sv.Status == SuperVoice.Statuses.Completed )
					expected++;
			int actual = vg.GetCompletedVoices().Count;
			Assert.AreEqual( expected, actual );
		}
		
		[Test]
		public void LinkVoicesToRelationships()
		{
			SuperUserRelationships hat = new SuperUserRelationships();
			// Every stored voice must then share this one relationships instance and the given
			// user id.
			this.vg.LinkVoicesToRelationships( hat, 2319 );
			foreach( SuperVoice sv in this.vg.Voices )
			{
				Assert.AreSame( hat, sv.UserRelationships );
				Assert.AreEqual( 2319, sv.UserId );
			}
		}

		#endregion
		
		[TestFixtureSetUp]
		public override void TestFixtureSetUp()
		{
			base.TestFixtureSetUp();
			// Initialised once for the whole fixture; SetUp does not repeat it, and
			// TestFixtureTearDown destroys it.
			Managers.VoiceManagerEnabled = true;
			Managers.TransAccountManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
		}

		[SetUp]
		public override void SetUp() 
		{
			base.SetUp();
			vg = new VoiceGrinder();
			// Each test starts from the update batch's modified voices; tests that need the
			// primary batch replace Voices themselves.
			vg.Voices = this.UpdateMockDownloadBatch.ModifiedVoices;
		}

		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
			Managers.Destroy();
		}

	}

}
