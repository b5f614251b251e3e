/*
 * Runs as a Windows service that starts the SOLLATRA processor, the notifications processor and
 * the folder cleaner as background tasks. All three managers get one shared cancellation source,
 * and the first two share one notification queue. OnStart reports start pending, launches the
 * tasks and then reports running. OnStop cancels the source and waits only on the SOLLATRA task,
 * asking the control manager for extra time while it waits. Service states are reported straight
 * through the Win32 SetServiceStatus call.
 */
using SlingshotLib;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using System.Threading;
using System.Threading.Tasks;

namespace SlingshotSvc
{
    /// <summary>
    /// Windows service hosting the SOLLATRA processor, notification sender and folder cleaner as
    /// background tasks that share one cancellation source; OnStop waits only for the SOLLATRA task.
    /// </summary>
    public class SlingshotSvc : ServiceBase
    {
        /// <summary>
        /// Field initializers run before this body, so the log and source names are already set
        /// when the event source is checked.
        /// </summary>
        public SlingshotSvc()
        {
            InitializeComponent();

            eventLog1 = new System.Diagnostics.EventLog();
            if (!System.Diagnostics.EventLog.SourceExists(EventLog_SourceName))
            {
                // Registers the source under the Application log on first run; the call needs
                // rights to write the event log registry settings.
                System.Diagnostics.EventLog.CreateEventSource(EventLog_SourceName, EventLog_LogName);
            }
            eventLog1.Source = EventLog_SourceName;
            eventLog1.Log = EventLog_LogName;
        }

        private System.Diagnostics.EventLog eventLog1;
        private System.ComponentModel.IContainer components = null;

        int eventId = 1;
        string EventLog_LogName = "Application";
        string EventLog_SourceName = "SlingshotSvc";

        private NLog.Logger processorLogger = NLog.LogManager.GetLogger("processorLog");
        private NLog.Logger resultsLogger = NLog.LogManager.GetLogger("resultsLog");
        private NLog.Logger serviceLogger = NLog.LogManager.GetLogger("serviceLog");
        private NLog.Logger notificationsLogger = NLog.LogManager.GetLogger("notificationsLog");
        private NLog.Logger folderCleanerLogger = NLog.LogManager.GetLogger("folderCleanerLog");

        private List<Task> tasks = new List<Task>();

        /// <summary>
        /// Created in OnStart; its Token is passed to the Run methods and the source itself is
        /// passed to each manager, so one Cancel in OnStop reaches all of them.
        /// </summary>
        private CancellationTokenSource _cancellationTokenSource;
        private Task _sollatraProcessorTask;
        private SOLLATRAProcessorManager _sollatraProcessorManager;

        private Task _logClearnerTask;

        //Catalog Cleaner
        private Task _catalogCleanerTask;

        //Notifications
        private Task _notificationsTask;
        private NotificationsManager _notificationsManager;
        /// <summary>
        /// Shared between the SOLLATRA processor and the notifications processor; the concurrent queue
        /// allows one task to enqueue while the other dequeues.
        /// </summary>
        ConcurrentQueue<NotificationItem> notificationQeueue = new ConcurrentQueue<NotificationItem>();

        //File Move
        private Task _folderCleanerTask;
        private FolderCleanerManager _folderCleanerManager;

        //SOLLATRA Processor
        public async Task RunSOLLATRAProcessor(CancellationToken token)
        {
            // A new manager is built each time the task starts, and the shared queue is assigned
            // so notifications produced here can reach the notifications processor.
            _sollatraProcessorManager = new SOLLATRAProcessorManager();
            _sollatraProcessorManager.CancelToken = _cancellationTokenSource;
            _sollatraProcessorManager.processorLogger = this.processorLogger;
            _sollatraProcessorManager.serviceLogger = serviceLogger;
            _sollatraProcessorManager.resultsLogger = resultsLogger;
            _sollatraProcessorManager.notificationsQueue = notificationQeueue;
            // Exceptions from Run are logged and the loop goes on, so only cancellation of the
            // token ends this task.
            while (true)
            {
                try
                {
                    serviceLogger.Debug("Starting the SOLLATRA Processor.");
                    _sollatraProcessorManager.Run();
                }
                catch (Exception ex)
                {
                    serviceLogger.Error("Exception while trying to run the SOLLATRA processor. " + ex.ToString());
                }
                // After cancellation this delay throws TaskCanceledException, which leaves the
                // loop and ends the task as canceled; OnStop then sees it through Wait.
                await Task.Delay(TimeSpan.FromSeconds(10), token);
            }
        }

        /// <summary>
        /// Unlike the SOLLATRA processor this runs Run once with no loop, so the task finishes when Run
        /// returns.
        /// </summary>
        public async Task RunNotificationsProcessor(CancellationToken token)
        {
            // Takes the same cancellation source and queue as the SOLLATRA manager; Run is
            // expected to read that queue.
            _notificationsManager = new NotificationsManager();
            _notificationsManager.CancelToken = _cancellationTokenSource;
            _notificationsManager.notificationsLogger = notificationsLogger;
            _notificationsManager.notificationsQueue = notificationQeueue;
            try
            {
                serviceLogger.Debug("Starting the Notifications Processor.");
                _notificationsManager.Run();
            }
            catch (Exception ex)
            {
                serviceLogger.Error("Exception while running the Notifications processor. " + ex.ToString());
            }
            // The delay only postpones task completion by one second, or ends it as canceled if
            // the token has already fired.
            await Task.Delay(TimeSpan.FromSeconds(1), token);
        }

        public async Task RunFolderCleanerProcessor(CancellationToken token)
        {
            // Only the logger and cancellation source are set; this manager takes no part in the
            // notification queue.
            _folderCleanerManager = new FolderCleanerManager();
            _folderCleanerManager.CancelToken = _cancellationTokenSource;
            _folderCleanerManager.logger = folderCleanerLogger;
            try
            {
                serviceLogger.Debug("Starting the Folder Cleaner Processor.");
                _folderCleanerManager.Run();
            }
            catch (Exception ex)
            {
                serviceLogger.Error("Exception while running the Folder Cleaner processor. " + ex.ToString());
            }
            await Task.Delay(TimeSpan.FromSeconds(1), token);
        }

        protected override void OnContinue()
        {
            eventLog1.WriteEntry("In OnContinue.");
        }

        protected override void OnStart(string[] args)
        {

            // Update the service state to Start Pending.  
            ServiceStatus serviceStatus = new ServiceStatus();
            // The 100000 ms wait hint gives the control manager up to 100 seconds before it treats
            // the start as hung.
            serviceStatus.dwCurrentState = ServiceState.SERVICE_START_PENDING;
            serviceStatus.dwWaitHint = 100000;
            SetServiceStatus(this.ServiceHandle, ref serviceStatus);

            eventLog1.WriteEntry("In OnStart");

            _cancellationTokenSource = new CancellationTokenSource();

            eventLog1.WriteEntry("Starting SOLLATRA processor.");
            // Task.Run with an async lambda returns a task for the whole async method, so waiting
            // on this task waits for the loop, not only its first step.
            _sollatraProcessorTask = Task.Run(() => RunSOLLATRAProcessor(_cancellationTokenSource.Token));

            eventLog1.WriteEntry("Starting log cleaner.");

            eventLog1.WriteEntry("Starting catalog cleaner.");

            // Notifications Manager
            eventLog1.WriteEntry("Starting notifications");
            // Started without being awaited; a failure only shows in the service log written by
            // the method.
            _notificationsTask = Task.Run(() => RunNotificationsProcessor(_cancellationTokenSource.Token));

            // File mover
            eventLog1.WriteEntry("Starting folder cleaner");
            _folderCleanerTask = Task.Run(() => RunFolderCleanerProcessor(_cancellationTokenSource.Token));

            eventLog1.WriteEntry("Service is now running.");

            serviceLogger.Info("Service is now STARTED. Version is {0}. Product version is {1}", Assembly.GetExecutingAssembly().GetName().Version.ToString(), "");

            // Update the service state to Running.  
            serviceStatus.dwCurrentState = ServiceState.SERVICE_RUNNING;
            // The same struct is reused, so the running status still carries the 100000 ms wait
            // hint and zero for all other fields.
            SetServiceStatus(this.ServiceHandle, ref serviceStatus);
        }


        /// <summary>
        /// Cancels all tasks, then waits for the SOLLATRA task in 10 second slices. Each slice asks the
        /// service control manager for more time, so the total wait is capped near 120 seconds.
        /// </summary>
        protected override void OnStop()
        {
            // Update the service state to Pending.  
            ServiceStatus serviceStatus = new ServiceStatus();
            serviceStatus.dwCurrentState = ServiceState.SERVICE_STOP_PENDING;
            // Stop pending is reported first so the control manager waits while the SOLLATRA task winds
            // down.
            serviceStatus.dwWaitHint = 100000;
            SetServiceStatus(this.ServiceHandle, ref serviceStatus);

            eventLog1.WriteEntry("In onStop.");
            // Cancelling first lets the SOLLATRA loop leave its delay; a Run already in progress
            // must notice the source itself.
            _cancellationTokenSource.Cancel();

            try
            {
                // With 10000 ms slices and a 120000 ms cap there are 12 allowed iterations.
                int dueTime = 10000;
                int maxWaitTimeInMilliseconds = 120000;
                int maxIterations = maxWaitTimeInMilliseconds / dueTime;
                int currentIteration = 1;

                // Wait rethrows a faulted or canceled task as AggregateException, which the first
                // catch below logs.
                while (!_sollatraProcessorTask.Wait(dueTime))
                {
                    // Traced: slices 1 to 12 each request more time, the 13th failed wait returns
                    // here after about 130 seconds, and the method ends without reporting stopped.
                    if (currentIteration > maxIterations) return; // Stop processing
                    serviceLogger.Debug("Waiting for Task _sollatraProcessorTask to finish. (" + currentIteration + " of " + maxIterations + ")" + Environment.NewLine);

                    serviceLogger.Debug(DateTime.Now.ToString() + ". Waiting for Task _sollatraProcessorTask to finish. (" + currentIteration + " of " + maxIterations + ")");
                    // Each request extends the stop deadline by another 10 seconds so the control
                    // manager keeps waiting.
                    RequestAdditionalTime(dueTime);
                    currentIteration++;
                }
            }
            catch (AggregateException aex)
            {
                serviceLogger.Error("ERROR while trying to stop running processes. " + aex.ToString() + Environment.NewLine);
                serviceLogger.Error("ERROR while trying to stop running processes. " + aex.ToString());
            }
            catch (Exception ex)
            {
                serviceLogger.Error("ERROR while trying to stop running processes. " + ex.ToString());
            }

            // Update the service state to Stopped.  
            serviceStatus.dwCurrentState = ServiceState.SERVICE_STOPPED;
            // Reached after the task ends within the limit or after a caught exception, but not
            // after the early return above.
            SetServiceStatus(this.ServiceHandle, ref serviceStatus);
        }

        /// <summary>
        /// components is never assigned in this class, so only the base disposal runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Values match the Win32 SERVICE_* state constants that SetServiceStatus expects in
        /// dwCurrentState.
        /// </summary>
        public enum ServiceState
        {
            SERVICE_STOPPED = 0x00000001,
            SERVICE_START_PENDING = 0x00000002,
            SERVICE_STOP_PENDING = 0x00000003,
            SERVICE_RUNNING = 0x00000004,
            SERVICE_CONTINUE_PENDING = 0x00000005,
            SERVICE_PAUSE_PENDING = 0x00000006,
            SERVICE_PAUSED = 0x00000007,
        }

        /// <summary>
        /// Sequential layout lets the struct marshal as the Win32 SERVICE_STATUS record of seven
        /// 32-bit fields in this order.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct ServiceStatus
        {
            public int dwServiceType;
            public ServiceState dwCurrentState;
            public int dwControlsAccepted;
            public int dwWin32ExitCode;
            public int dwServiceSpecificExitCode;
            public int dwCheckPoint;
            public int dwWaitHint;
        };

        /// <summary>
        /// SetLastError keeps the Win32 error code available through Marshal.GetLastWin32Error,
        /// though the return value is not checked here.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true)]
        private static extern bool SetServiceStatus(IntPtr handle, ref ServiceStatus serviceStatus);

        /// <summary>
        /// Creates an event log component that the constructor later replaces, and sets the service
        /// name the control manager uses.
        /// </summary>
        private void InitializeComponent()
        {
            eventLog1 = new EventLog();
            ((ISupportInitialize)(this.eventLog1)).BeginInit();
            // 
            // SlingshotSvc
            // 
            this.ServiceName = "SlingshotSvc";
            ((ISupportInitialize)(this.eventLog1)).EndInit();

        }
    }
}
