/*
 * Static host for a desktop application. A subclass supplies title, name, icon, version, main form
 * and persistence manager, and InitializeApplication drives the whole lifetime. It stores the
 * instance, then either does a short test-mode setup or shows a splash dialog and runs the main
 * form. After that it calls Destroy behind a closing form and may launch an update agent.
 * Initialize starts the shared temp-folder cleaner, the conflicting-application checker and
 * persistence, and Destroy stops them. All shared objects live in static fields, and accessors
 * such as AppTitle need InitializeApplication to have stored the instance first.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.UI;
using IxneLia.SharedCodeCS.UpdateAgentLib;
using IxneLia.WordController2;
using Quiksoft.EasyMail.SMTP;

namespace IxneLia.SharedCodeCS.Util
{
	public abstract class IxneLiaApplication
	{
		#region private
		/// <summary>
		/// Set only by Initialize, from the subclass's CreatePersistenceManager. It is null until
		/// then.
		/// </summary>
		internal static PersistenceManager persistenceManager;
		internal static ConflictingApplicationChecker conflictingApplicationChecker = new ConflictingApplicationChecker();
		/// <summary>
		/// When true, RegisterApplication prepares the macro copy actions even if InitializeWord is
		/// false.
		/// </summary>
		static bool installTelsarixMacros = false;
		static DirectoryCleaner tempDirectoryCleaner = new DirectoryCleaner();
		static UpdateAgent updateAgent;
		#endregion
		#region public
		/// <summary>
		/// State allows only these transitions: Idle to Busy, Configuring or Terminating, and each
		/// of those back to Idle.
		/// </summary>
		public enum ApplicationState { Idle, Busy, Configuring, Terminating };
		public delegate void ChangedEventHandler(System.EventArgs e);
		public static event ChangedEventHandler Changed;
		/// <summary>
		/// Raised after every accepted State change, on the thread that set State.
		/// </summary>
		protected static void OnChanged( System.EventArgs e )
		{
			if( Changed != null )
				Changed( e );
		}
		#endregion

		#region properties
		public static PersistenceManager PersistenceManager
		{
			get
			{
				return persistenceManager;
			}
		}
		public static ConflictingApplicationChecker ConflictingApplicationChecker
		{
			get
			{
				return conflictingApplicationChecker;
			}
		}
		public static bool InstallTelsarixMacros
		{
			get
			{
				return installTelsarixMacros;
			}
			set
			{
				installTelsarixMacros = value;
			}
		}
		public static string TempDirectory
		{
			get
			{
				// Machine-wide temp folder, CommonApplicationData\IxneLia\<product name>\Temp.
				return Path.Combine( Environment.GetFolderPath( Environment.SpecialFolder.CommonApplicationData ), @"IxneLia\" + IxneLiaApplication.AppPathName+@"\Temp" );
			}
		}

		public static DirectoryCleaner TempDirectoryCleaner
		{
			get
			{
				return tempDirectoryCleaner;
			}
		}
		public static LogFile logFile = null;
		public static bool TestMode
		{
			get
			{
				return testMode;
			}
			set
			{
				testMode = value;
			}
		}

		public static bool InitializeTransWrapper
		{
			get
			{
				return initializeTransWrapper;
			}
			set
			{
				initializeTransWrapper = value;
			}
		}
		public static TransWrapper TransWrapper
		{
			get
			{
				return transWrapper;
			}
			set
			{
				transWrapper = value;
			}
		}
		public static bool InitializeWord
		{
			get
			{
				return initializeWord;
			}
			set
			{
				initializeWord = value;
			}
		}
		public static IxneLia.WordController2.WordController2 WordController
		{
			get
			{
				return wordController;
			}
			set
			{
				wordController = value;
			}
		}
		public static ArrayList CommandLineArguments
		{
			get
			{
				return commandLineArguments;
			}
			set
			{
				commandLineArguments = value;
			}
		}
		public static UpdateAgent UpdateAgent
		{
			get
			{
				return updateAgent;
			}
			set
			{
				updateAgent = value;
			}
		}

		public static SMTPServer SmtpServer
		{
			get
			{
				return smtpServer;
			}
		}

		/// <summary>
		/// Read from the "Cluster" section of the configuration on every access. The shown default
		/// applies when the setting is absent.
		/// </summary>
		public static String JezebelClusterURL
		{
			get
			{
				return Config.getSetting( "Cluster", "JezebelClusterURL", "http://cluster.example/cluster/" );
			}
		}
		#endregion

		#region private
		static bool testMode = false;
		/// <summary>
		/// Both flags default to true, so the test-mode path creates Word and TransWrapper unless a
		/// caller turns them off first. Destroy also checks initializeWord.
		/// </summary>
		static bool initializeTransWrapper = true;
		static TransWrapper transWrapper = null;
		static bool initializeWord = true;
		static IxneLia.WordController2.WordController2 wordController = null;
		static ArrayList commandLineArguments = new ArrayList();
		static SMTPServer smtpServer = new SMTPServer();
		#endregion

		#region Application state methods
		public static ApplicationState State
		{
			set
			{
				// Any other transition throws and raises no Changed event, including setting the
				// current state again. For example, Busy to Configuring throws and must go Busy,
				// then Idle, then Configuring.
				if( state == ApplicationState.Idle && value == ApplicationState.Busy )
				{
					state = value;
				}
				else if( state == ApplicationState.Idle && value == ApplicationState.Configuring )
				{
					state = value;
				}
				else if( state == ApplicationState.Busy && value == ApplicationState.Idle )
				{
					state = value;
				}
				else if( state == ApplicationState.Configuring && value == ApplicationState.Idle )
				{
					state = value;
				}
				else if( state == ApplicationState.Idle && value == ApplicationState.Terminating )
				{
					state = value;
				}
				else if( state == ApplicationState.Terminating && value == ApplicationState.Idle )
				{
					state = value;
				}
				else
				{
					throw new Exception( "Cannot change state from " + state + " to " + value );
				}
				OnChanged( EventArgs.Empty );
			}

			get
			{
				return state;
			}
		}

		/// <summary>
		/// Every run starts in Idle.
		/// </summary>
		internal static ApplicationState state = ApplicationState.Idle;
		#endregion

		#region delegated methods
		/// <summary>
		/// Set at the start of InitializeApplication. AppTitle, AppName, AppIcon and AppVersion all
		/// dereference it.
		/// </summary>
		private static IxneLiaApplication ixneLiaApplicationInstance = null;
		public static IxneLiaApplication IxneLiaApplicationInstance
		{
			get
			{
				return ixneLiaApplicationInstance;
			}
		}

		public abstract string getAppTitle();
		public abstract string getAppName();
		public abstract Icon getAppIcon();

		public abstract string AppVersionImpl
		{
			get;
		}
		public abstract Form getMainForm();
		public abstract PersistenceManager CreatePersistenceManager();
		#endregion

		#region Testing
		private static void doTestModeInitialization()
		{
			// Test setup opens Word invisibly and creates TransWrapper, each only when its flag is
			// set.
			if( InitializeWord )
			{
				WordController = WordControllerFactory.getWordController();
				WordController.WordVisible = false;
				WordController.openWordApplication();
				WordController.BeginKillWordWindowsThread();
			}
			if( InitializeTransWrapper )
			{
				TransWrapper = new TransWrapper();
			}
		}

		/// <summary>
		/// Initializes the main Application window, if there's no instance, 
		/// then displays a splash window and initializes WordController, TransWrapper or other 
		/// application stuff which will be shared across the application. 
		/// Finally shows the Application main form
		/// </summary>
		/// <param name="app"></param>
		public static void InitializeApplication( IxneLiaApplication app )
		{
			bool updateIxneLia = false;
			try
			{
				// Stored before anything else, so the splash dialog and the subclass can already
				// use the static accessors.
				ixneLiaApplicationInstance = app;

				// if there's no name, this thread must be main
				if( System.Threading.Thread.CurrentThread.Name == null )
				{
					System.Threading.Thread.CurrentThread.Name = "Main";
				}

				// Test mode returns right after Initialize, skipping the splash, the main form and
				// the shutdown block, so Destroy is not called here.
				if( TestMode )
				{
					doTestModeInitialization();
					ixneLiaApplicationInstance.Initialize();
					return;
				}
				else
				{
					ApplicationSplash s = new ApplicationSplash();
					s.AppTitle = ixneLiaApplicationInstance.getAppTitle();
					s.AppName = ixneLiaApplicationInstance.getAppName();
					s.Icon = AppIcon;
					s.ConflictingApplications.AddRange( ixneLiaApplicationInstance.GetConflictingApplications() );
					// OK means startup succeeded. Otherwise the StartupException, if any, is
					// shown, and the code still continues to the shutdown block below.
					bool result = ( s.ShowDialog() == DialogResult.OK );

					if( result == false )
					{
						string exception = "";
						if ( s.StartupException != null)
							exception = s.StartupException.ToString();

						MessageBox.Show( "Fatal Error. Unable to Initialize Application, exiting.\r\n\r\n" + exception,
							ixneLiaApplicationInstance.getAppTitle() );
					}
					else 
					{
						Form frmMain = ixneLiaApplicationInstance.getMainForm();
						// A null main form exits and returns at once, so Destroy is skipped.
						if( frmMain == null)
						{
							Application.Exit();
							return;
						}

						try
						{
							// Application.Run blocks until the main form closes. Only then can a
							// form implementing IUpdateAgentInvoker ask for an update. An
							// exception from the message loop is logged and swallowed, so shutdown
							// still runs.
							Application.Run( frmMain );
							if ( frmMain is IUpdateAgentInvoker )
							{
								updateIxneLia = ((IUpdateAgentInvoker)frmMain).UpdateAppOnExit();
							}
						}
						catch( Exception exc )
						{
							Log.logEvent( exc.ToString() );
						}	
					}
				}
			}
			catch ( Exception exc)
			{
				// The exception is logged and rethrown, which skips the shutdown block below.
				Log.logEvent( "Failed to initialize application: " + exc.ToString() );
				throw exc;
			}
			

			// Shutdown: DoEvents lets the closing form paint before Destroy blocks the thread. Any
			// exception in this block is swallowed, including one from launching the update agent.
			try
			{
				FormAppExiting form = new FormAppExiting();
				form.Message = "Closing "+ app.getAppTitle();
				form.Show();
				Application.DoEvents();
				ixneLiaApplicationInstance.Destroy();
				form.IgnoreClosing = false;
				form.Close();
				// The update agent is launched only after Destroy has finished.
				if( updateIxneLia )
				{
					if (!IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgentUtil.LaunchUpdateAgent()) 
					{
						MessageBox.Show("Update Agent was not found in this computer. You must install Update Agent before you can apply any updates.");
					}
				}
			}
			catch( Exception )
			{}
		}

		/// <summary>
		/// Returns State to Idle. Every non-Idle state has an allowed transition to Idle, so this
		/// step cannot throw.
		/// </summary>
		public virtual void Initialize()
		{
			if( State != ApplicationState.Idle )
			{
				State = ApplicationState.Idle;
			}
			// The cleaner is started only when it is not already running, so repeated Initialize
			// calls do not start it twice. It is given this product's temp folder and a maximum
			// age of "1" day.
			if( tempDirectoryCleaner.DirectoryCleanerRunning == false )
			{
				Directory.CreateDirectory(TempDirectory);
				tempDirectoryCleaner.Directory = TempDirectory;
				tempDirectoryCleaner.MaxAgeDays = "1";
				tempDirectoryCleaner.start();
			}

			// Start Conflictiong Application thread
			if( conflictingApplicationChecker.State == States.Stopped )
			{
				conflictingApplicationChecker.conflictingApplications.Clear();
				conflictingApplicationChecker.conflictingApplications.AddRange( GetConflictingApplications() );
				conflictingApplicationChecker.Start();
			}

			// Initialize persistence
			persistenceManager = IxneLiaApplicationInstance.CreatePersistenceManager();
			// The directory setter creates the folder under LocalApplicationData\IxneLia\<product
			// name>\Persistence.
			PersistenceManager.Directory = System.IO.Path.Combine( System.Environment.GetFolderPath( System.Environment.SpecialFolder.LocalApplicationData ), @"IxneLia\" + IxneLiaApplication.AppPathName+@"\Persistence" );
		}

		public static string AppVersion
		{
			get
			{
				return ixneLiaApplicationInstance.AppVersionImpl;
			}

		}

		/// <summary>
		/// Trimmed product name. The temp, persistence and include paths are built from it, so
		/// these folders are separate for each product.
		/// </summary>
		public static string AppPathName
		{
			get
			{
				return System.Windows.Forms.Application.ProductName.Trim();
			}
		}

		public static void createIxneLiaDirInComAppData()
		{
			string ixneLiaDirInCommonAppData = Path.Combine( Environment.GetFolderPath( Environment.SpecialFolder.CommonApplicationData ), "IxneLia" );
			if( !File.Exists( ixneLiaDirInCommonAppData ))
			{
				Directory.CreateDirectory( ixneLiaDirInCommonAppData );
				FileUtil.setAccessControlToFolderorFile( ixneLiaDirInCommonAppData );
			}
		}
		/// <summary>
		/// When Word or the macros are wanted, this fills two copy actions: the macro file from the
		/// install folder and the Include folder from common application data, both copied into
		/// Word's startup folder. Both actions are added to the list even when left empty. AppName
		/// and AppVersion need the instance to be set.
		/// </summary>
		public static void RegisterApplication()
		{
			PostAction macroDotPostAction = new PostAction();
			PostAction includeDirPostAction = new PostAction();

			if( InitializeWord || installTelsarixMacros )
			{
				// Prepare data to do stuff after download
				// copy macro to word startup directory
				WordController = WordControllerFactory.getWordController();
				// Kept in a static field exposed by WordStartupDir, which stays null until this
				// method runs.
				wordStartupDirectory = WordController.getWordStartupDirectory();
				macroDotPostAction.FromDir = System.IO.Path.Combine( AppDomain.CurrentDomain.BaseDirectory, "TELSARIXMacros.dot" );
				macroDotPostAction.ToDir = wordStartupDirectory;

				//copy include dir to word startup directory
				includeDirPostAction.FromDir = Path.Combine( System.Environment.GetFolderPath( System.Environment.SpecialFolder.CommonApplicationData ), @"IxneLia\" + IxneLiaApplication.AppPathName+@"\Include" );
				includeDirPostAction.ToDir = wordStartupDirectory;
			}

			// Register this application, passing the information required to download the latest version
			System.Collections.Generic.List<PostAction> postActions = new System.Collections.Generic.List<PostAction>();
			postActions.Add( macroDotPostAction );
			postActions.Add( includeDirPostAction );

			IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgentUtil.registerApplication( AppName, AppVersion, AppDomain.CurrentDomain.BaseDirectory, postActions );
		}

		private static String wordStartupDirectory;
		public static String WordStartupDir
		{
			get
			{
				return wordStartupDirectory;
			}
		}

		public static string AppTitle 
		{
			get
			{
				return ixneLiaApplicationInstance.getAppTitle();
			}
		}

		public static string AppName 
		{
			get
			{
				return ixneLiaApplicationInstance.getAppName();
			}
		}

		public static Icon AppIcon 
		{
			get
			{
				return ixneLiaApplicationInstance.getAppIcon();
			}
		}

		/// <summary>
		/// The default is an empty list. An override feeds both the splash dialog and the
		/// conflicting-application checker.
		/// </summary>
		public virtual ArrayList GetConflictingApplications()
		{
			return new ArrayList();
		}

		/// <summary>
		/// Each stop is wrapped in its own try, so one failure does not prevent the others. For
		/// example, a null updateAgent only raises an exception that is swallowed. Word cleanup
		/// runs only when initializeWord is set.
		/// </summary>
		public virtual void Destroy()
		{
			if( initializeWord )
			{
				try
				{
					wordController.cleanUp();
				}
				catch( Exception ){}
			}
			try
			{
				updateAgent.Stop();
			}
			catch( Exception ){}
			try
			{
				tempDirectoryCleaner.stop();
			}
			catch( Exception ){}
			try
			{
				conflictingApplicationChecker.Stop();
			}
			catch( Exception ){}
		}
		#endregion
	}

	#region SAMPLE
	/// <summary>
	/// Minimal subclass showing the required overrides, with an entry point that hands itself to
	/// InitializeApplication.
	/// </summary>
	public class IxneLiaApplicationSample : IxneLiaApplication
	{
		private Form mainForm = new Form();

		public override string getAppTitle()
		{
			return "IxneLiaApplicationSample";
		}
		
		public override string getAppName()
		{
			return System.Windows.Forms.Application.ProductName;
		}

		public override Icon getAppIcon()
		{
			return null;
		}

		public override string AppVersionImpl
		{
			get
			{
				return "1.0.1";
			}

		}

		public override void Initialize()
		{
			base.Initialize ();
		}

		public override void Destroy()
		{
			base.Destroy ();
		}

		public override Form getMainForm()
		{
			mainForm.Text = "IxneLiaApplicationSample";
			return mainForm;
		}
		public override PersistenceManager CreatePersistenceManager()
		{
			return new PersistenceManager();
		}
		
		/// <summary>
		/// Windows Forms needs its UI thread to run in a single-threaded apartment.
		/// </summary>
		[STAThread]
		public static void Main()
		{
			IxneLiaApplication.InitializeApplication( new IxneLiaApplicationSample() );
		}
	}
	#endregion
}
