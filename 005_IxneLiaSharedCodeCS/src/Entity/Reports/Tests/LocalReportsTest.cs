/*
 * Exercises LocalReports against real Word documents. Most tests copy a sample .doc into a report
 * directory under the temporary directory, run the handler returned by Load so the collection
 * fills from that directory, and then check opening, saving, flagging for submit, deleting and
 * destroying through the attached Word controller. Other tests call Add and Remove with in-memory
 * SuperReports and watch the RowInserted and RowDeleted events. SetUp gives each test a new
 * LocalReports with a fresh controller, and TearDown cleans that controller up.
 */
using System;
using System.IO;
using NUnit.Framework;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	[TestFixture]
	public class LocalReportsTest: IxneLiaTest
	{
		private LocalReports localReports;
		private SuperReport sr;
		private Report r;
		/// <summary>
		/// Counted by arh_CorruptReports; tests that check it reset it to zero before subscribing.
		/// </summary>
		private int receivedCorruptReportsEventCount;
		/// <summary>
		/// Set by the RowInserted and RowDeleted handlers so a test can assert that the event
		/// carried the same SuperReport it passed in.
		/// </summary>
		private SuperReport reportInserted;
		private SuperReport reportDeleted;
			
		[Test]
		public void SaveAndClose()
		{
			PrepareLocalReports( @"SharedCodeCS\CreateReportTest-1.doc" ); 
			// Load only returns a handler: the collection stays empty until DoCall runs, as
			// Load_BadReports asserts by checking Count between the two calls.
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			localReports.OpenDocument( sr );
			Assert.IsTrue( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			localReports.SaveAndClose( sr );
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			// The second SaveAndClose runs on a document that is already closed; the test passes
			// only if that call does not throw.
			localReports.SaveAndClose( sr );
		}

		/// <summary>
		/// Leaves exactly one file in the report directory. Emptying it first stops leftovers from
		/// earlier tests from changing what Load finds, and localReports[0] then refers to the
		/// copied file.
		/// </summary>
		private void PrepareLocalReports( string filename ) 
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			
			FileUtil.EmptyDirectory(localReports.ReportDirectory);

			string path  = System.IO.Path.Combine(TestDataDirectory, filename);
			// Plain concatenation works here because the combined directory string ends with a
			// backslash.
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );

			File.Copy( path, fileToCreate, true);
			// Resets the copy's attributes to Normal, which clears any read-only flag carried over
			// from the test data, so later saving, locking and deleting act on a writable file.
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
		}

		[Test]
		public void FlagForSubmit_DocumentIsOpen()
		{
			PrepareLocalReports( @"SharedCodeCS\CreateReportTest-1.doc" ); 
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			// The document is opened through the controller directly, not through OpenDocument, so
			// the test checks that FlagForSubmit closes a document however it was opened.
			localReports.WordController.openDocument( sr.WordDocumentFilename );
			Assert.AreEqual( SuperReport.SubmissionStates.NotReadyForSubmit, sr.SubmissionState );
			Assert.IsTrue( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			localReports.FlagForSubmit( sr );
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			Assert.AreEqual( SuperReport.SubmissionStates.ReadyForSubmit, sr.SubmissionState );
			Assert.AreEqual( 0, sr.SubmissionFailureCount );
		}

		[Test]
		public void FlagForSubmit_DocumentNotOpen()
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			string path  = System.IO.Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );
			File.Copy( path, fileToCreate, true);
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
			
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			Assert.AreEqual( SuperReport.SubmissionStates.NotReadyForSubmit, sr.SubmissionState );
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			localReports.FlagForSubmit( sr );
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			Assert.AreEqual( SuperReport.SubmissionStates.ReadyForSubmit, sr.SubmissionState );
			Assert.AreEqual( 0, sr.SubmissionFailureCount );
		}

		[Test]
		public void FlagForSubmit_SetSubmissionFailureCountToZero()
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			string path  = System.IO.Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );
			File.Copy( path, fileToCreate, true);
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
			
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			// Writes the field directly to put a non-zero count in place; FlagForSubmit must bring
			// it back to 0.
			sr.submissionFailureCount = 6;
			localReports.FlagForSubmit( sr );
			Assert.AreEqual( 0, sr.SubmissionFailureCount );
		}

		[Test]
		[ExpectedException( typeof( IxneLia.SharedCodeCS.Util.LoggedException ) )]
		public void FlagForSubmit_DocumentIsLocked()
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			string path  = System.IO.Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );
			File.Copy( path, fileToCreate, true);
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
			
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			FileStream fs = null;
			try 
			{
				// A write stream on the file keeps it in use while Delete runs, and the expected
				// LoggedException must come from that call.
				fs = new FileStream( fileToCreate, FileMode.Open, FileAccess.Write );
				localReports.Delete( sr, new IxneLia.SharedCodeCS.Entity.Voices.VoiceSelectedView() );
			} 
			finally 
			{
				// Closing in finally releases the file even when the expected exception is thrown,
				// so the next test can empty the directory.
				fs.Close();
			}
		}

		[Test]
		public void Delete_RemoveSRFromSV()
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			string path  = System.IO.Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );
			File.Copy( path, fileToCreate, true);
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
			
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			IxneLia.SharedCodeCS.Entity.Voices.VoiceSelectedView voiceSelectedView = new IxneLia.SharedCodeCS.Entity.Voices.VoiceSelectedView();
			IxneLia.SharedCodeCS.Entity.Voices.SuperVoice superVoice = new IxneLia.SharedCodeCS.Entity.Voices.SuperVoice();
			// The voice is added to the view under its VoiceId, and sr is put in its
			// LocalSuperReports. Delete is then expected to reach this voice through the view and
			// drop sr, taking the count from 1 to 0.
			superVoice.voice.voiceId = "1";
			voiceSelectedView.Add( superVoice.VoiceId, superVoice );
			
			superVoice.LocalSuperReports.Add( sr );
			Assert.AreEqual( 1, superVoice.LocalSuperReports.Count );
			localReports.Delete( sr, voiceSelectedView );
			Assert.AreEqual( 0, superVoice.LocalSuperReports.Count );
		}

		[Test]
		public void Delete_DocumentIsNotOpen()
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			string path  = System.IO.Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );
			File.Copy( path, fileToCreate, true);
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
			
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			Assert.IsTrue( File.Exists( sr.WordDocumentFilename) );
			Assert.AreEqual( 1, localReports.Count );
			// Deleting a report whose document is not open removes it from the collection and also
			// removes its file from disk.
			localReports.Delete( sr, new IxneLia.SharedCodeCS.Entity.Voices.VoiceSelectedView() );
			Assert.AreEqual( 0, localReports.Count );
			Assert.IsFalse( File.Exists( sr.WordDocumentFilename) );
		}

		[Test]
		[ExpectedException( typeof( IxneLia.SharedCodeCS.Util.LoggedException ) )]
		public void Delete_DocumentIsLocked()
		{
			localReports.ReportDirectory = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\");
			string path  = System.IO.Path.Combine(TestDataDirectory, @"SharedCodeCS\CreateReportTest-1.doc");
			string fileToCreate = System.IO.Path.Combine(TemporaryDirectory, @"TouchType2\LocalReports\") + FileUtil.GetFileName( path );
			File.Copy( path, fileToCreate, true);
			File.SetAttributes( fileToCreate, FileAttributes.Normal );
			
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			FileStream fs = null;
			try 
			{
				fs = new FileStream( fileToCreate, FileMode.Open, FileAccess.Write );
				localReports.Delete( sr, new IxneLia.SharedCodeCS.Entity.Voices.VoiceSelectedView() );
			} 
			finally 
			{
				fs.Close();
			}
		}

		[Test]
		public void OpenDocument()
		{
			PrepareLocalReports( @"SharedCodeCS\CreateReportTest-1.doc" ); 
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall(); 
			SuperReport sr = (SuperReport) localReports[0];
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			localReports.OpenDocument( sr );
			Assert.IsTrue( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
		}

		[Test]
		[ExpectedException( typeof( System.IO.FileNotFoundException ) )]
		public void OpenDocument_FileNotFoundException()
		{
			PrepareLocalReports( @"SharedCodeCS\CreateReportTest-1.doc" ); 
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall(); 
			SuperReport sr = (SuperReport) localReports[0];

			// Points the report at a file that does not exist, so OpenDocument must throw
			// FileNotFoundException.
			sr.wordDocumentFilename = "asfas"; // just throw some random filename at it

			localReports.OpenDocument( sr );
		}

		[Test]
		public void Destroy()
		{
			PrepareLocalReports( @"SharedCodeCS\CreateReportTest-1.doc" ); 
			AsynchRequestHandlerLoad arh = localReports.Load();
			arh.DoCall();
			SuperReport sr = (SuperReport) localReports[0];
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			localReports.OpenDocument( sr );
			Assert.IsTrue( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
			// Destroy must close documents that are still open, which the final documentOpen check
			// confirms.
			localReports.Destroy();
			Assert.IsFalse( localReports.WordController.documentOpen( sr.WordDocumentFilename ) );
		}

		/// <summary>
		/// Counts each CorruptReports event and requires every event to name at least one file.
		/// </summary>
		protected void arh_CorruptReports( object sender, CorruptReportsEventArgs e ) 
		{
			receivedCorruptReportsEventCount ++;
			Assert.IsTrue( e.Filenames.Count > 0, "Report filename is populated" );
		}

		[Test]
		public void Load_GoodReports()
		{
			PrepareLocalReports( @"SharedCodeCS\CreateReportTest-1.doc" ); 
			receivedCorruptReportsEventCount = 0;
			Assert.AreEqual( 0, localReports.Count );
			AsynchRequestHandlerLoad arh = localReports.Load();
			// The handler is attached after Load but before DoCall because the event is raised
			// while DoCall reads the directory.
			arh.CorruptReports += new AsynchRequestHandlerLoad.CorruptReportsEventHandler(arh_CorruptReports);	
			arh.DoCall();
			Assert.AreEqual( 1, localReports.Count );
			Assert.AreEqual( 0, receivedCorruptReportsEventCount );
			Assert.IsTrue( File.Exists( ((SuperReport) localReports[0]).WordDocumentFilename ) );
		}

		[Test]
		public void Load_BadReports()
		{
			// Loads a single bad document: it must not be added (Count stays 0) and it must raise
			// exactly one CorruptReports event.
			PrepareLocalReports( @"TouchType2\badReports\TMP-1019352149-20050720.doc" ); 
			receivedCorruptReportsEventCount = 0;
			AsynchRequestHandlerLoad arh = localReports.Load();
			Assert.AreEqual( 0, localReports.Count );
			arh.CorruptReports += new AsynchRequestHandlerLoad.CorruptReportsEventHandler(arh_CorruptReports);	
			arh.DoCall();
			Assert.AreEqual( 0, localReports.Count );
			Assert.AreEqual( 1, receivedCorruptReportsEventCount );
		}

		protected void localReports_RowInserted(object sender, IxneLia.SharedCodeCS.Util.ViewEventArgs e)
		{
			reportInserted = (SuperReport) e.o;
		}

		protected void localReports_RowDeleted(object sender, IxneLia.SharedCodeCS.Util.ViewEventArgs e)
		{
			reportDeleted = (SuperReport) e.o;
		}

		[Test]
		public void Add()
		{
			r = new Report();
			r.globalTelsarixReportId = "1";
			r.globalTelsarixTransId = "5";
			sr = new SuperReport(r);
			reportInserted = null;
			localReports.RowInserted += new IxneLia.SharedCodeCS.Util.View.RowInsertedEventHandler(localReports_RowInserted);
			localReports.Add( sr );
			Assert.AreEqual( 1, localReports.Count );
			Assert.AreSame( sr, reportInserted );
		}

		[Test]
		[ExpectedException( typeof( IxneLia.SharedCodeCS.Util.IdAlreadyExistsException ) )]
		public void Add_ReportAlreadyExists()
		{
			r = new Report();
			// Adding the same report twice throws IdAlreadyExistsException on the second Add.
			r.id = "1";
			r.globalTelsarixReportId = "1";
			r.globalTelsarixTransId = "5";
			sr = new SuperReport(r);
			localReports.Add( sr );
			localReports.Add( sr );
		}

		[Test]
		public void Remove()
		{
			r = new Report();
			r.globalTelsarixReportId = "1";
			r.globalTelsarixTransId = "5";
			sr = new SuperReport(r);
			localReports.Add( sr );
			Assert.AreEqual( 1, localReports.Count );
			reportDeleted = null;
			localReports.RowDeleted += new IxneLia.SharedCodeCS.Util.View.RowDeletedEventHandler(localReports_RowDeleted);
			// Remove must take the count from 1 to 0 and raise RowDeleted with the same instance.
			localReports.Remove( sr );
			Assert.AreEqual( 0, localReports.Count );
			Assert.AreSame( sr, reportDeleted );
		}

		[Test]
		[ExpectedException( typeof( IxneLia.SharedCodeCS.Util.IdDoesNotExistException ) )]
		public void Remove_NoLocalReports()
		{
			r = new Report();
			r.globalTelsarixReportId = "1";
			r.globalTelsarixTransId = "5";
			sr = new SuperReport(r);
			// Removing a report that was never added throws IdDoesNotExistException.
			localReports.Remove( sr );
		}
	
		#region Set Up and Tear Down

		[SetUp]
		public void SetUp()
		{
			localReports = new LocalReports();
			// WordUtil.KillWordApplications runs before a new controller is assigned to the
			// wordController field; the tests then reach that controller through the
			// WordController property.
			WordUtil.KillWordApplications();
			localReports.wordController = WordController2.WordControllerFactory.getWordController();
		}
		
		[TearDown]
		public void TearDown()
		{
			// Runs after every test, including tests that end in an expected exception, so each
			// test's controller is cleaned up before the next SetUp.
			localReports.WordController.cleanUp();
		}

		#endregion

	}
}
