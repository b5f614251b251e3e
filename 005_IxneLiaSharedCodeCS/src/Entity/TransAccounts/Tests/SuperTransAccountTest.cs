/*
 * Exercises SuperTransAccount: its migration marker file, loading from TT1 and TT2 directories,
 * the save-and-reload round trip, and the defaults set by the constructor. SetUp builds a fresh
 * account named "aamt" before each test and points tt2AcctDirectory at an "aamt" folder under
 * TemporaryDirectory; several tests share that folder. Tests tagged HardwareTest need a TT1 work
 * directory located on the machine, and most of them assert nothing beyond running without an
 * exception. MasterPersistanceTest sets values on dictating physicians, worktypes, templates and a
 * flag, saves them, reloads into the same object and checks each value.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts.Tests
{
    using System;
    using System.IO;
    using IxneLia.SharedCode2;
    using IxneLia.SharedCodeCS.Entity.AccountGroups;
    using IxneLia.SharedCodeCS.Entity.Physicians;
    using IxneLia.SharedCodeCS.Entity.Reports;
    using NUnit.Framework;

    /// <summary>
    /// Provides SuperTransAccount unit testing capabilities.
    /// </summary>
    [TestFixture]
    public class SuperTransAccountTest : IxneLiaTest
    {
        private SuperTransAccount sta;
        private string            accountName1;
        private string            tt2AcctDirectory;

		/// <summary>
		/// Verifies the result against the presence of the MigratedFromTT1 marker file.
		/// </summary>
		[Test]
		public void AlreadyTriedToMigrate()
		{
			// This is the same folder as tt2AcctDirectory. The expected value is read from disk
			// rather than fixed, so the test holds whether or not an earlier test left the marker
			// behind.
			string directoryName = Path.Combine(TemporaryDirectory, accountName1);

			bool result = sta.AlreadyTriedToMigrate(directoryName);

			Assert.AreEqual(File.Exists(Path.Combine(directoryName, "MigratedFromTT1")), result);
		}

		[Test]
		public void MarkAsAlreadyTriedToMigrate()
		{
			string directoryName = Path.Combine(TemporaryDirectory, accountName1);

			string markerFile    = Path.Combine(directoryName, "MigratedFromTT1");

			// The folder is deleted recursively first, so the assertion below requires
			// MarkAsAlreadyTriedToMigrate to create the missing directory as well as the marker
			// file.
			if (Directory.Exists(directoryName))
				Directory.Delete(directoryName, true); // Ensure that it don't exist before starting...

			Assert.AreEqual(false, Directory.Exists(directoryName));

			sta.MarkAsAlreadyTriedToMigrate(directoryName);

			Assert.AreEqual(true, File.Exists(markerFile));
		}		
		
        [Test] [Category("HardwareTest")]
        public void LocateTT1WorkDirectory()
        {
			// There is no assertion; the test fails only if the lookup throws.
			string workdir = sta.LocateTT1WorkDirectory();
        }

        [Test] [Category("HardwareTest")]
        public void LoadFromTT1Directory()
		{
			// The TT1 source is the account's subfolder in the located work directory, and the
			// converted output goes to tt2AcctDirectory.
			string tt1Directory = Path.Combine(sta.LocateTT1WorkDirectory(), accountName1);

            sta.LoadFromTT1Directory(tt1Directory, tt2AcctDirectory);
        }

        [Test] [Category("HardwareTest")]
        public void LoadFromTT2Directory()
        {
            sta.LoadFromTT2Directory(tt2AcctDirectory);
        }

        [Test] [Category("HardwareTest")]
        public void SaveToPersistance()
        {
			string tt1Directory = Path.Combine(sta.LocateTT1WorkDirectory(), accountName1);

			string outputDirectory = Path.Combine(TemporaryDirectory, accountName1);
			
			// The account is imported from TT1 into the temporary folder and then saved to that
			// same folder, so the save runs on imported data.
			sta.LoadFromTT1Directory(tt1Directory, outputDirectory);
            sta.SaveToPersistence(outputDirectory);
        }

		/// <summary>
		/// Functional test of persistance that touches several of the core domain classes
		/// </summary>
		[Test]
		public void MasterPersistanceTest()
		{
			#region Set up data

			Physician dps = new Physician();
			dps.id        = "1";
            dps.firstName = "Joe";
            dps.lastName  = "Shmoe";
            
			sta.DictatingPhysicians.UseRemoteList           = false;
			sta.DictatingPhysicians.DefaultDictatingPhysician = dps;
			
			SuperPhysician sdp = new SuperPhysician(dps);
			// Entries are keyed by physician id, which is why a single entry is expected in the
			// Count check after the reload.
			sta.DictatingPhysicians.localPhysicians.Add(dps.id, sdp);

			ReportWorktype rw = new ReportWorktype();
			rw.name           = "STAT";
			rw.description	  = "STAT yo";
			
			sta.ReportWorktypes.UseRemoteList        = false;
			sta.ReportWorktypes.DefaultWorktype      = rw;

			SuperReportWorktype ssr = new SuperReportWorktype(rw);
			sta.ReportWorktypes.localReportWorktypes.Add(rw.name, ssr);
			
			sta.Templates.DefaultTemplateFilename    = Path.Combine(Path.Combine(tt2AcctDirectory,"templates"), "123.dot");
			sta.Templates.LastUsedTemplateFilename =   Path.Combine(Path.Combine(tt2AcctDirectory,"templates"), "456.dot");

			sta.AlwaysSubmitAsIncomplete = true;

			// The marker is written into the same directory that SaveToPersistence and
			// LoadFromPersistence use.
			sta.MarkAsAlreadyTriedToMigrate(tt2AcctDirectory);

			#endregion

			#region Save and reset values

			sta.SaveToPersistence(tt2AcctDirectory);

			// The data is loaded back into the same instance rather than into a new
			// SuperTransAccount.
			sta.LoadFromPersistence(tt2AcctDirectory);

			#endregion

			#region Assert and validate results
			
			Assert.AreEqual(false,  sta.DictatingPhysicians.UseRemoteList);
            Assert.AreEqual("1",    sta.DictatingPhysicians.DefaultDictatingPhysician.id);
			Assert.AreEqual(1,      sta.DictatingPhysicians.localPhysicians.Count);

			Assert.AreEqual(false,  sta.ReportWorktypes.UseRemoteList);
			Assert.AreEqual("STAT", sta.ReportWorktypes.DefaultWorktype.name);
			Assert.AreEqual(1,      sta.ReportWorktypes.localReportWorktypes.Count);

			Assert.AreEqual(Path.Combine(Path.Combine(tt2AcctDirectory, "templates"), "123.dot"), sta.Templates.DefaultTemplateFilename);
			Assert.AreEqual(Path.Combine(Path.Combine(tt2AcctDirectory, "templates"), "456.dot"),	sta.Templates.LastUsedTemplateFilename);

			Assert.IsTrue(sta.AlwaysSubmitAsIncomplete);
			#endregion
		}

        [Test]
        public void Constructor()
        {
            // This local variable shadows the sta field, so the test inspects a freshly
            // constructed account untouched by SetUp.
            SuperTransAccount sta = new SuperTransAccount();

            Assert.IsNotNull(sta.ReportWorktypes);
            // A new account starts with remote lists enabled for both worktypes and dictating
            // physicians.
            Assert.IsTrue(sta.ReportWorktypes.UseRemoteList);

            Assert.IsNotNull(sta.Templates);

            Assert.IsNotNull(sta.DictatingPhysicians);
            Assert.IsTrue(sta.DictatingPhysicians.UseRemoteList);

            Assert.IsNotNull(sta.Settings);
        }

        
        [SetUp]
        public void SetUp()
        {
            sta                 = new SuperTransAccount();

            accountName1        = "aamt";

            sta.TransAccount = new TransAccount();

            sta.TransAccount.name = "aamt";
            sta.TransAccount.description = "aamt yo!";

            // Directory names for import and export
            tt2AcctDirectory     = Path.Combine(TemporaryDirectory, accountName1);
        }
    }
}
