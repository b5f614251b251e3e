/*
 * NUnit fixture for VoiceFiles, which maps a voice id to a file in VoiceFileDirectory and fetches
 * missing files through a TransWrapper. TestFixtureSetUp authenticates the shared wrapper once;
 * SetUp points a new VoiceFiles at the TouchType2 test data folder and hands it that wrapper.
 * Local tests expect "<id>.SOLLATRA" there, while the remote tests switch to an emptied temporary
 * folder so the file has to be downloaded. Fetch returns a request object, and DoCall is run on
 * the test thread, after which Result holds the file path.
 */
using System;
using System.IO;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{

	[TestFixture]
	public class VoiceFilesTest : IxneLiaTest
	{
		#region instance variables

		private VoiceFiles voiceFiles;
		/// <summary>
		/// Shared by every test and by submitVoice, and authenticated once before any call to the
		/// service.
		/// </summary>
		private TransWrapper transWrapper = new TransWrapper();

		#endregion

		#region unit tests

		[Test]
		public void IsVoiceFileLocal()
		{
			// Voice "1" must exist as 1.SOLLATRA in the TouchType2 test data folder that SetUp uses.
			bool actual = voiceFiles.IsVoiceFileLocal( "1" );
			Assert.IsTrue( actual );
		}

		[Test]
		public void GetFilename()
		{
			string actual = voiceFiles.GetFilename( "1" );
			Assert.AreEqual( Path.Combine( voiceFiles.VoiceFileDirectory, "1.SOLLATRA" ), actual );
			actual = voiceFiles.GetFilename( "100" );
			// An id with no matching file gives null rather than a path.
			Assert.AreEqual( null, actual );
		}

		[Test]
		public void Fetch_Local()
		{
			string voiceId = "1";
			Assert.IsTrue( voiceFiles.IsVoiceFileLocal( voiceId ) );
			// DoCall runs the request on this thread, so Result can be checked straight after; for
			// a local file it is the existing path.
			AsynchRequestHandlerFetchVoicefiles request = voiceFiles.Fetch( voiceId );
			request.DoCall();
			Assert.AreEqual( Path.Combine( voiceFiles.VoiceFileDirectory, voiceId + ".SOLLATRA" ), request.Result );
		}

		/// <summary>
		/// Uploads a SOLLATRA file from test data so that a fresh voice id exists on the server but not
		/// locally.
		/// </summary>
		private Voice submitVoice()
		{
			string path = "";
			string filename = "AAA 0022.SOLLATRA";
			byte[] voiceFile = null;

			path = Path.Combine( this.TestDataDirectory, "TouchType2" );
			string fullyQualifiedFilename = Path.Combine( path, filename );
			voiceFile = FileUtil.ReadFile( fullyQualifiedFilename );
			VoiceWorktype voiceWorktype = new VoiceWorktype();
			voiceWorktype.id = "2043";
			Physician transcriptionist = new Physician();
			transcriptionist.id = "2043";
			// Returns the Voice created on the server, whose voiceId the caller then fetches.
			Voice voice = transWrapper.submitVoice2( 
				voiceFile,
				"aamt",
				voiceWorktype,
				transcriptionist,
				"0",
				"01",
				"",
				"" );

			return voice;
		}

		[Test]
		public void Fetch_NotLocal()
		{
			this.voiceFiles.VoiceFileDirectory = Path.Combine( this.TemporaryDirectory, 
				"testLocal" );
			// The folder is emptied, and created if missing, so the newly submitted voice cannot
			// already be local.
			FileUtil.EmptyDirectory( this.voiceFiles.VoiceFileDirectory ); 
			if ( !Directory.Exists( this.voiceFiles.VoiceFileDirectory ) )
				Directory.CreateDirectory( this.voiceFiles.VoiceFileDirectory );

			string voiceId;
			Voice voice = submitVoice();
			voiceId = voice.voiceId;

			Assert.IsFalse( voiceFiles.IsVoiceFileLocal( voiceId ) );
			AsynchRequestHandlerFetchVoicefiles request = voiceFiles.Fetch( voiceId );
			request.DoCall();
			Assert.IsTrue( voiceFiles.IsVoiceFileLocal( voiceId ) );
			// A fetched SOLLATRA file comes back with a lowercase ".sollatra" extension, unlike the ".SOLLATRA"
			// of the local test data.
			Assert.IsTrue( request.Result.EndsWith( ".sollatra" ) );
			// The temporary folder is removed so later runs start without it.
			Directory.Delete( this.voiceFiles.VoiceFileDirectory, true );
		}

		[Test]
		public void Fetch_NotLocal_Truespeech()
		{
			this.voiceFiles.VoiceFileDirectory = Path.Combine( this.TemporaryDirectory, 
				"testLocal" );
			FileUtil.EmptyDirectory( this.voiceFiles.VoiceFileDirectory ); 

			// Uses a fixed id instead of submitting a file, and expects a .wav file to come back.
			AsynchRequestHandlerFetchVoicefiles request = voiceFiles.Fetch("3226755");
			request.DoCall();
			Assert.IsTrue( voiceFiles.IsVoiceFileLocal("3226755") );
			Assert.AreEqual( ".wav", 
				request.Result.Substring( request.Result.Length - 4 ) );
		}

		#endregion

		[SetUp]
		public void SetUp()
		{
			this.voiceFiles = new VoiceFiles();
			this.voiceFiles.VoiceFileDirectory = Path.Combine( this.TestDataDirectory, "TouchType2" );
			if ( !Directory.Exists( this.voiceFiles.VoiceFileDirectory ) )
				Directory.CreateDirectory( this.voiceFiles.VoiceFileDirectory );
			this.voiceFiles.TransWrapper = transWrapper;
		}
		
		[TestFixtureSetUp]
		public override void TestFixtureSetUp()
		{
			base.TestFixtureSetUp();
			// The wrapper must be authenticated before submitVoice or Fetch reach the service.
			this.transWrapper.Authenticate( base.UserNameIxnelia, base.PasswordIxnelia, null );
		}
	}

}
