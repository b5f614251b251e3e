/*
 * Polls on a LoopingThread for processes named in a shared list. The constructor sets the thread
 * name and a SleepMilliseconds of 60000. On each DoLoop pass, every listed name found running is
 * logged and raises ApplicationConflict. A process that stays running is reported again on every
 * pass.
 */
using System;
using System.Collections;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Util {

  public class ApplicationConflictEventArgs : EventArgs
  {
    public string ApplicationName = "";

    public ApplicationConflictEventArgs( string applicationName )
    {
      ApplicationName = applicationName;
    }

  }

  public class ConflictingApplicationChecker : LoopingThread {
    public delegate void ApplicationConflictEventHandler( object sender, ApplicationConflictEventArgs e );
    public event ApplicationConflictEventHandler ApplicationConflict;
		
    /// <summary>
    /// The list is wrapped with ArrayList.Synchronized because other threads add names through
    /// ConflictingApplications while the loop reads it.
    /// </summary>
    internal ArrayList conflictingApplications = ArrayList.Synchronized(new ArrayList());
    
    public ConflictingApplicationChecker() {
      Name = "ConflictingApplicationChecker";
      SleepMilliseconds = 60000;
    }

    protected virtual void OnApplicationConflict( ApplicationConflictEventArgs e )
    {
      // Handlers run on the checker's own thread. The null test skips raising the event when there
      // are no subscribers.
      if(ApplicationConflict != null) ApplicationConflict(this,e);
    }

    public ArrayList ConflictingApplications {
      get {
        return conflictingApplications;
      }
    }

    public override bool DoLoop() {
      // ToArray takes a snapshot, so names added or removed during the pass cannot break the
      // foreach enumeration.
      foreach (string exe in conflictingApplications.ToArray()) {
        if(IxneLia.SharedCode2.WindowsUtil.isProcessRunning(exe)) {
          Log.logEvent("Found conflicting application: " + exe);
          OnApplicationConflict( new ApplicationConflictEventArgs( exe ) );
        }
      }
      return true;
    }
  }
}
