/*
 * Tests LoopingThread's start and stop cycle: the events it raises, the State it reports, and
 * whether Stop ends the thread by interrupting it or, once StopTimeoutMilliseconds passes, by
 * aborting it. Setup makes a new plain LoopingThread for each test and hooks its three events to
 * flag-setting handlers; TearDown stops it, ignoring the exception Stop throws when nothing is
 * running. Two subclasses override DoLoop: one stays busy past the stop timeout, the other ends
 * after one pass.
 */
using System;
using System.Threading;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {

	[TestFixture]
	public class LoopingThreadTest {

        private LoopingThread lt = null;

        public class LoopingThreadWorker : LoopingThread
        {
            /// <summary>
            /// A billion float divisions keep DoLoop busy well past the 500 ms stop timeout it is
            /// used with; dividing by i = 0 on the first pass gives infinity, not an exception, in
            /// float arithmetic.
            /// </summary>
            public override bool DoLoop()
            {
                Log.logEvent("Worker is starting");

                float loop = 1f;

                // do something time consuming
                for (int i = 0; i < 1000000000; i++)
                {
                    loop = loop / i;
                }

                Log.logEvent("Worker is stopped");
                return true;

            } // DoLoop

        } // LoopingThreadWorker


        /// <summary>
        /// This worker counts its loop and ends after the first.
        /// </summary>
        public class OneLoopWorker : LoopingThread
        {
            public int Loops;

            public override bool DoLoop()
            {
                Loops++;
                // Setting State to Stopping inside DoLoop asks the loop to end after this pass, so
                // Loops should finish at exactly 1.
                State = States.Stopping;
                return true;
            }
        }

        #region Handlers
        private bool receivedStartedEvent;
        protected void Started(object sender, EventArgs e)
        {
            receivedStartedEvent = true;
        }

        private bool receivedStoppingEvent;
        protected void Stopping(object sender, EventArgs e)
        {
            receivedStoppingEvent = true;
        } // Stopping

        private bool receivedStoppedEvent;
        protected void Stopped(object sender, EventArgs e)
        {
            receivedStoppedEvent = true;
        } // Stopped

        #endregion

        [Test]
        public void StartAndStop()
        {
            // The asserts follow Start and Stop with no wait, so Started, Stopping and Stopped are
            // raised before those calls return.
            Assert.AreEqual(lt.State, States.Stopped);
            lt.Start();
            Assert.IsTrue(receivedStartedEvent);
            Assert.AreEqual(lt.State, States.Running);
            lt.Stop();
            Assert.IsTrue(receivedStoppingEvent);
            Assert.AreEqual(lt.State, States.Stopped);
            Assert.IsTrue(receivedStoppedEvent);


        } // StartAndStop

        /// <summary>
        /// After Start the thread loops, however soon it first looks at the state. Four threads
        /// start workers at once, so that a new thread often runs before its starter goes on.
        /// </summary>
        [Test]
        public void StartedThreadLoops()
        {
            int notLooped = 0;
            Thread[] starters = new Thread[4];
            for (int s = 0; s < starters.Length; s++)
            {
                starters[s] = new Thread(delegate()
                {
                    for (int i = 0; i < 100; i++)
                    {
                        OneLoopWorker worker = new OneLoopWorker();
                        worker.Start();
                        // Each of the 400 workers (four starters times 100) gets up to 1 s to
                        // reach Stopped; 0 loops means DoLoop never ran and 2 means the Stopping
                        // request was not honoured.
                        DateTime until = DateTime.Now.AddSeconds(1);
                        while (worker.State != States.Stopped && DateTime.Now < until)
                            Thread.Sleep(10);
                        // notLooped is shared by the four starter threads, so it is raised with
                        // Interlocked.
                        if (worker.Loops != 1)
                            Interlocked.Increment(ref notLooped);
                    }
                });
                starters[s].Start();
            }
            foreach (Thread starter in starters)
                starter.Join();
            Assert.AreEqual(0, notLooped);
        } // StartedThreadLoops

        [Test]
        public void Stop_WaitUntilStopped_True_Interrupted()
        {

            lt.Start();
            // The base LoopingThread ends by interruption, so the abort path is not taken.
            Thread.Sleep(250);

            // this will interrupt it
            lt.Stop();
            Assert.IsTrue(lt.StopInterruptedThread);
            Assert.IsFalse(lt.StopAbortedThread);

            Assert.IsTrue(receivedStoppingEvent);
            Assert.AreEqual(lt.State, States.Stopped);

        } // Stop_WaitUntilStopped_True_Interrupted


        [Test]
        public void Stop_WaitUntilStopped_True_Aborted()
        {
            // This local lt hides the field, so TearDown stops the field's unstarted thread rather
            // than this one.
            LoopingThread lt = new LoopingThreadWorker();

            // 500 ms is far shorter than the worker's loop, so Stop ends it by abort, not by
            // interrupt.
            lt.StopTimeoutMilliseconds = 500;

            lt.Start();
            Thread.Sleep(250);

            // this will abort it
            lt.Stop();
            Assert.IsFalse(lt.StopInterruptedThread);
            Assert.IsTrue(lt.StopAbortedThread);

            Assert.AreEqual(lt.State, States.Stopped);

            // The exception from stopping an already stopped thread is caught, so the test passes
            // whether or not it is thrown.
            try
            {
                // this should throw an exception because 
                // we're disposed
                lt.Stop();
            }
            catch (Exception)
            {
            }

        } // Stop_WaitUntilStopped_True_Aborted



        [Test]
        [ExpectedException(typeof(Exception))]
        public void Start_Not_Stopped()
        {

            lt.Start();
            lt.Start();

        } // Start_Not_Stopped




        [Test]
        [ExpectedException(typeof(Exception))]
        public void Stop_Not_Running()
        {

            lt.Stop();

        } // Stop_Not_Running





        [SetUp] 
        public void Setup()
        {
            lt = new LoopingThread();

            receivedStartedEvent = false;
            receivedStoppingEvent = false;
            receivedStoppedEvent = false;

            lt.Started  += new LoopingThread.StartedEventHandler(Started);
            lt.Stopping += new LoopingThread.StoppingEventHandler(Stopping);
            lt.Stopped  += new LoopingThread.StoppedEventHandler(Stopped);
        } // Setup
        
        [TearDown]
        public void TearDown()
        {
            // Many tests leave lt stopped or never start it, and Stop then throws, so the
            // exception is swallowed.
            try
            {
                lt.Stop();
            }
            catch (Exception)
            {
            }
        } // tearDown

	} // class
} // namespace
