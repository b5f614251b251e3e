/*
 * Runs DoLoop repeatedly on a background thread, sleeping SleepMilliseconds between passes, until
 * State leaves Running. Start creates and starts the thread. Stop sets Stopping and, when asked to
 * wait, polls the thread: it interrupts the thread while it sleeps and aborts it once
 * StopTimeoutMilliseconds has passed. Run's finally always sets Stopped and raises the Stopped
 * event, which ends Stop's wait. State is the field both threads read and write to hand over
 * control.
 */
using System;
using System.Threading;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Util
{
	/// <summary>
	/// LoopingThread.
	/// 
	/// This class is not thread safe. The public methods must be called from
	/// the same thread.
	/// </summary>
	public class LoopingThread
	{
		#region delegates
		public delegate void StartedEventHandler( Object sender, EventArgs e );
		public delegate void StoppingEventHandler( Object sender, EventArgs e );
		public delegate void StoppedEventHandler( Object sender, EventArgs e );
		#endregion

		#region events
		public event StartedEventHandler Started;
		public event StoppingEventHandler Stopping;
		public event StoppedEventHandler Stopped;

		protected virtual void OnStarted( EventArgs e )
		{
			if(Started != null)
				Started(this,e);
		}

		protected virtual void OnStopping( EventArgs e )
		{
			if(Stopping != null)
				Stopping(this,e);
		}

		protected virtual void OnStopped( EventArgs e )
		{
			if(Stopped != null)
				Stopped(this,e);
		}
		#endregion

		#region private members
		private Thread thread = null;
		/// <summary>
		/// Taken by Start and Stop only; Run never takes it.
		/// </summary>
		private object lockObject = new object();

		// properties
		private string name = "Looping thread";
		private int sleepMilliseconds = 1000;
		private int stopTimeoutMilliseconds = 5000;
		/// <summary>
		/// These flags record how a stop ended. They are set to true here but never reset.
		/// </summary>
		private bool stopInterruptedThread = false;
		private bool stopAbortedThread = false;
		/// <summary>
		/// Start is allowed only from Stopped, and Stop only from Running.
		/// </summary>
		private States state = States.Stopped;
		#endregion

		#region properties
		public string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}
		public int SleepMilliseconds
		{
			get
			{
				return this.sleepMilliseconds;
			}
			set
			{
				this.sleepMilliseconds = value;
			}
		}
		public int StopTimeoutMilliseconds
		{
			get
			{
				return this.stopTimeoutMilliseconds;
			}
			set
			{
				this.stopTimeoutMilliseconds = value;
			}
		}
		public bool StopInterruptedThread
		{
			get
			{
				return this.stopInterruptedThread;
			}
		}
		public bool StopAbortedThread
		{
			get
			{
				return this.stopAbortedThread;
			}
		}
		public States State
		{
			get
			{
				return this.state;
			}
			set
			{
				this.state = value;
			}
		}
		#endregion

		/// <summary>
		/// Reads the thread's state, so it is usable only after Start has created the thread.
		/// </summary>
		public override string ToString()
		{
			return name + " state is " + State + " - Internal thread state is " + this.thread.ThreadState;
		}

	    public virtual void Start()
		{
			lock(lockObject)
			{
				// Starting again requires Run's finally to have already set Stopped.
				if(this.state != States.Stopped)
				{
					throw new Exception( "Cannot start thread, it's state is " + State );
				}
				Log.logEvent( "Starting " + name );
				thread = new Thread( new ThreadStart( this.Run ) );
				thread.Name = this.Name;
				// A background thread does not keep the process alive on exit.
				thread.IsBackground = true;
				// Running is set before the thread starts, so the loop always sees it. The wait
				// below covers thread startup only.
				this.state = States.Running;
				thread.Start();
				// Polls every 100 ms, still holding the lock, until the thread leaves Unstarted.
				// Only then is Started raised.
				while( ThreadState.Unstarted == ( thread.ThreadState & ThreadState.Unstarted ) )
				{
					Log.logEvent( "Waiting for thread to start, " + ToString() );
					Thread.Sleep( 100 );
				}
				Log.logEvent( ToString() );
				OnStarted( EventArgs.Empty );
			}
		}

		public virtual void Stop()
		{
			Stop(true);
		}

	    public void Stop( bool waitUntilStopped )
		{
			lock(this.lockObject)
			{
				if(this.State != States.Running )
				{
					throw new Exception( "Cannot stop thread, it's state is " + State );
				}

				Log.logEvent( "Stopping " + name );
				// Run's loop checks State before each pass and before each sleep, so this value
				// ends the loop at its next check.
				this.State = States.Stopping;
				OnStopping( EventArgs.Empty );
				// our loop will check the state, therefore it will produce a clean exit.
				// However, the loop may be busy doing something, in this case we want to
				// wait and time it out to end up interrupting it or aborting it.
				if( waitUntilStopped )
				{
					DateTime begin = DateTime.Now;
					// Every 100 ms the loop checks the worker. If it has ended, State is set to
					// Stopped here as well. If it is sleeping, it is interrupted, which ends Run.
					// Otherwise DoLoop is busy, and the remaining time is computed: with 5000 ms
					// allowed and 5200 ms elapsed it is -200, so the thread is aborted and the
					// loop checks again.
					while( this.State == States.Stopping )
					{
						Thread.Sleep( 100 );
						if( (ThreadState.Stopped == (thread.ThreadState & ThreadState.Stopped)) ||
							(ThreadState.Aborted == (thread.ThreadState & ThreadState.Aborted)) )
						{
							Log.logEvent( "Exiting Stopping loop - " + ToString() );
							State = States.Stopped;
						}
						else if( ThreadState.WaitSleepJoin == (thread.ThreadState & ThreadState.WaitSleepJoin) )
						{
							Log.logEvent( "Interrupting sleep of " + thread.Name );
							stopInterruptedThread = true;
							thread.Interrupt();
						}
						else
						{
							TimeSpan difference = DateTime.Now.Subtract( begin );
							int timeout = (int)(this.StopTimeoutMilliseconds - difference.TotalMilliseconds);
							Log.logEvent( "Waiting for a busy DoLoop to stop...(timeout in " + timeout + "ms) " + ToString() );

							if( timeout < 0 )
							{
								Log.logEvent( "Busy doLoop took too long, aborting thread..." );
								stopAbortedThread = true;
								try
								{
									thread.Abort();
								}
								catch( Exception ){}
								continue;
							}
						}
					}
				}
				else
				{
					// Without waiting, there is one 100 ms pause and at most one interrupt. Stop
					// may return while State is still Stopping, and Run sets Stopped later.
					Thread.Sleep( 100 );
					if( ThreadState.WaitSleepJoin == (thread.ThreadState & ThreadState.WaitSleepJoin) )
					{
						Log.logEvent( "Interrupting sleep of " + thread.Name );
						stopInterruptedThread = true;
						thread.Interrupt();
					}
				}
				Log.logEvent( ToString() );
			}
		}

		private void Run()
		{
			try
			{
				// State is rechecked after DoLoop, so a stop requested during a pass skips the
				// sleep.
				while( State == States.Running  )
				{
					DoLoop();
					if( State == States.Running )
					{
						Thread.Sleep( SleepMilliseconds );
					}
				}
			}
			catch( ThreadInterruptedException )
			{
				Log.logEvent( "Sleeping Looping Thread stopped by interruption." );
			}
			catch( ThreadAbortException )
			{
				Log.logEvent( "Sleeping Looping Thread stopped by abortion." );
			}
			catch( Exception e )
			{
				Log.logEvent( "Looping Thread stopped normally: " + e.ToString() );
			}
			finally
			{
				// Always runs on the worker thread, so Stopped is set and the event raised however
				// the loop ended.
				this.State = States.Stopped;
				OnStopped( EventArgs.Empty );
			}
		}

		/// <summary>
		/// Run ignores the returned value. Override this with the work for one pass.
		/// </summary>
		public virtual bool DoLoop()
		{
			Log.logEvent( "Looping, this should be overridden by someone" );
			Thread.Sleep( 250 );
			// must always return true
			return true;
		}
	}
}
