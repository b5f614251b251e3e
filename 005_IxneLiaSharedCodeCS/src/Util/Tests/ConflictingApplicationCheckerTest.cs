using System.Threading;
using System.Windows.Forms;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Views;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Transaction;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests
{
	[TestFixture]
	public class ConflictingApplicationCheckerTest
	{
        /// <summary>
        /// Shared by both tests through the handler, so each test resets it to zero before starting
        /// the checker.
        /// </summary>
        private int applicationConflictCount = 0;

        /// <summary>
        /// Counts every conflict the checker raises, so any number of events above zero passes the
        /// positive test.
        /// </summary>
        public void cac_ApplicationConflict(object o, ApplicationConflictEventArgs e)
        {
            applicationConflictCount++;

            Log.logEvent("Recieved ApplicationConflictEventArgs: " + e.ApplicationName);
        }

        [Test]
        public void DoLoop_ConflictingApplicationExists()
        {
            applicationConflictCount = 0;

            ConflictingApplicationChecker cac = new ConflictingApplicationChecker();
            cac.ApplicationConflict += new ConflictingApplicationChecker.ApplicationConflictEventHandler(this.cac_ApplicationConflict);
            
            // Add the app to check
            cac.ConflictingApplications.Add("lsass");

            // Change to 100 ms so we can stop it quickly after the test the execution
            cac.SleepMilliseconds = 100;

            // Go
            cac.Start();

            // With a 100 ms interval, 500 ms gives the checker about five passes before Stop is
            // called.
            Thread.Sleep(500);

            cac.Stop();

            Assert.IsTrue(applicationConflictCount > 0);

        } // DoLoop_ConflictingApplicationExists


        [Test]
        public void DoLoop_ConflictingApplicationDoesNotExist()
        {
            applicationConflictCount = 0;

            ConflictingApplicationChecker cac = new ConflictingApplicationChecker();
            cac.ApplicationConflict += new ConflictingApplicationChecker.ApplicationConflictEventHandler(this.cac_ApplicationConflict);
            
            // Add the app to check
            cac.ConflictingApplications.Add("thisappdoesnotexist");

            // Change to 100 ms so we can stop it quickly after the test the execution
            cac.SleepMilliseconds = 100;

            // Go
            cac.Start();

            Thread.Sleep(500);

            cac.Stop();

            Assert.AreEqual(0, applicationConflictCount);

        } // DoLoop_ConflictingApplicationDoesNotExist


        [Test]
        public void DoLoop_RunningProgramIsReported()
        {
            applicationConflictCount = 0;

            ConflictingApplicationChecker cac = new ConflictingApplicationChecker();
            cac.ApplicationConflict += new ConflictingApplicationChecker.ApplicationConflictEventHandler(this.cac_ApplicationConflict);

            // This very program is running, on any system.
            cac.ConflictingApplications.Add(System.Diagnostics.Process.GetCurrentProcess().ProcessName);
            cac.SleepMilliseconds = 100;
            cac.Start();
            // Up to 5 s for the first pass: listing the processes can be slow the first time.
            for (int i = 0; i < 50 && applicationConflictCount == 0; i++)
                Thread.Sleep(100);
            cac.Stop();

            Assert.IsTrue(applicationConflictCount > 0);
        }


	} // class
} // namespace
