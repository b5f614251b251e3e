/*
 * Exercises IxneLiaApplication's static state machine, its Changed event, Word cleanup on Destroy
 * and full start-up. SetUp kills any running Word and builds a fresh application in test mode, and
 * TearDown destroys it, so every test starts from a new instance. Transitions go through the
 * static State property, which refuses some moves and raises Changed, while the lower-case state
 * field is set directly to arrange a starting state. The user name and password come from the
 * IxneLiaTest base class.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	///<summary>
	/// A test fixture for IxneLiaApplication.cs
	///</summary>
	[TestFixture]
	public class IxneLiaApplicationTest : IxneLiaTest {

        /// <summary>
        /// A separate instance kept for the Initialize test; its main form is polled to tell when
        /// start-up has finished.
        /// </summary>
        private IxneLiaApplication telsarixSample = new IxneLiaApplicationSample();

        #region State Machine Tests
        
        [Test]
        [ExpectedException(typeof(Exception))]
        public void StateMachine_InvalidTransition()
        {

            // Configuring to Busy is refused by the State setter; the next test shows Busy to
            // Configuring is refused too.
            IxneLiaApplication.state= IxneLiaApplication.ApplicationState.Configuring;

            // this should throw an exception
            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Busy;

        } // StateMachine_InvalidTransition

        [Test]
        [ExpectedException(typeof(Exception))]
        public void StateMachine_InvalidTransition2()
        {

            IxneLiaApplication.state = IxneLiaApplication.ApplicationState.Busy;

            // this should throw an exception
            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Configuring;
        } // StateMachine_InvalidTransition2


        [Test]
        public void StateMachine_Terminating()
        {
            // Terminating is accepted from the state SetUp leaves behind.
            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Terminating;
        } // StateMachine_Terminating


        #endregion

        #region Events
        bool receivedIdle;
        bool receivedBusy;
        bool receivedConfiguring;
        bool receivedTerminating;
        
        /// <summary>
        /// Reads State when the event is raised, so a flag is set only if the new state is already
        /// stored by then.
        /// </summary>
        private void Changed(EventArgs e)
        {

            if (IxneLiaApplication.State == IxneLiaApplication.ApplicationState.Busy)
            {
                receivedBusy = true;
            }

            if (IxneLiaApplication.State == IxneLiaApplication.ApplicationState.Idle)
            {
                receivedIdle = true;
            }

            if (IxneLiaApplication.State == IxneLiaApplication.ApplicationState.Configuring)
            {
                receivedConfiguring = true;
            }

            if (IxneLiaApplication.State == IxneLiaApplication.ApplicationState.Terminating)
            {
                receivedTerminating = true;
            }


        } // Changed


        [Test]
        public void Events()
        {

            // initialize our state
            receivedIdle = false;
            receivedBusy = false;
            receivedConfiguring = false;
            receivedTerminating = false;

            IxneLiaApplication.Changed += new IxneLiaApplication.ChangedEventHandler(Changed);

            // Each assert follows its set with no wait, so Changed must fire synchronously inside
            // the State setter.
            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Busy;
            Assert.AreEqual(true, receivedBusy);

            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Idle;
            Assert.AreEqual(true, receivedIdle);

            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Configuring;
            Assert.AreEqual(true, receivedConfiguring);

            // The path to Terminating goes back through Idle; no flag is checked for this step.
            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Idle;

            IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Terminating;
            Assert.AreEqual(true, receivedTerminating);

        } // Events



        #endregion



        #region Transaction Wrapper Tests

        [Test]
        public void Initialize_TransWrapper()
        {

            // this should connect to main
            IxneLiaApplication.TransWrapper.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
            // This blocks until authentication finishes; it needs the IxneLia user name and
            // password from IxneLiaTest.
            IxneLiaApplication.TransWrapper.wait(0);

        } // Initialize_Transwrapper

        [Test]
        public void EnsureWordGetsKilledOnClose()
        {

            // SetUp's application must have a Word controller, and after Destroy no Word process
            // may remain; SetUp's kill of stray Word processes keeps earlier ones from spoiling
            // the check.
            Assert.IsNotNull(IxneLiaApplication.WordController);

            IxneLiaApplication.IxneLiaApplicationInstance.Destroy();

            Assert.IsFalse(WordUtil.AreAnyWordsRunning());

        } // EnsureWordGetsKilledOnClose

        #endregion



        #region Initialize/Destory tests

        private void InitApp()
        {
            IxneLiaApplication.TestMode = false;
            IxneLiaApplication.InitializeApplication(telsarixSample);
        } // InitApp


        [Test]
        public void Initialize()
        {

            // InitApp runs the full start-up, with TestMode false, on a background thread so that
            // thread does not keep the test process alive.
            Thread t = new Thread(new ThreadStart(InitApp));
            t.Name = "InitApp";

            // the idle class runs forever in the case of Initialize
            // so execute in a separate thread
            t.IsBackground = true;
            t.Start();
        
            // wait for our new application form to be shown to continue
        
            bool wait = true;
            int i=0;
            // Polls every 500 ms until the form exists and has a handle; the counter gives up
            // after the twelfth check, about 6 s, and the asserts run either way.
            while (wait && (telsarixSample.getMainForm() == null || !telsarixSample.getMainForm().IsHandleCreated))
            {
                if (i++ > 10)
                {
                    wait = false;
                }
                Log.logEvent("Waiting for initialize to complete (and load form)");
                Thread.Sleep(500);
            } // while loop


            // After start-up the application must be Idle, with the temp directory cleaner and the
            // conflicting-application checker running and a persistence manager set.
            Assert.AreEqual(IxneLiaApplication.ApplicationState.Idle, IxneLiaApplication.State);

            Assert.IsTrue(IxneLiaApplication.TempDirectoryCleaner.DirectoryCleanerRunning);
            
            Assert.AreEqual(States.Running, IxneLiaApplication.ConflictingApplicationChecker.State);

            Assert.IsNotNull(IxneLiaApplication.PersistenceManager);

            // this will destroy
            IxneLiaApplication.IxneLiaApplicationInstance.getMainForm().Close();

        } // Initialize




        #endregion

        [SetUp]
        public void SetUp()
        {
            // Kill all Word applications if any are running
            if (WordUtil.AreAnyWordsRunning())
            {
                WordUtil.KillWordApplications();
            }

            IxneLiaApplication.TestMode = true;
            // TestMode is set true before initializing; only Initialize's own start-up runs with
            // it false.
            IxneLiaApplication telsarix = new IxneLiaApplicationSample();
            IxneLiaApplication.InitializeApplication(telsarix);
        } // setup

        [TearDown]
        public void TearDown()
        {
            // Destroys the instance held in IxneLiaApplicationInstance after every test.
            IxneLiaApplication.IxneLiaApplicationInstance.Destroy();
        } // teardown







	} // class
} // namespace
