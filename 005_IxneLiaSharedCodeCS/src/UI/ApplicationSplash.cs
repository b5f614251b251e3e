/*
 * Borderless splash form that runs application startup in stages and reports the outcome through
 * its DialogResult. Load fills the labels, centres the form and starts a half-second timer. The
 * timer's Elapsed handler runs on the UI thread through SynchronizingObject, stops the timer and
 * starts InitApp on a background thread. InitApp works through logging, instance and conflict
 * checks, command-line capture, Word setup, registration, update and macro checks, mail settings
 * and the application's own Initialize, showing each stage in lblProgress. Helpers that touch
 * controls re-run themselves through Invoke when called off the UI thread. Success closes the form
 * with OK, an exception closes it with Abort and keeps the cause in StartupException, and some
 * checks stop the whole application through Application.Exit instead.
 */
using System;
using System.IO;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using Quiksoft.EasyMail.SMTP;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.UI
{
    public class ApplicationSplash : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label lblVersion;
        private System.Windows.Forms.Label lblCopyright;
        private System.Windows.Forms.Label lblAppName;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label lblProgress;
        /// <summary>
        /// Fires once after Load to hand startup off to a background thread; see
        /// timerInitApp_Elapsed.
        /// </summary>
        private System.Timers.Timer timerInitApp;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Set only in InitApp's catch block, so it stays null both on success and on the
        /// early-exit paths that call Application.Exit.
        /// </summary>
        private Exception startupException = null;
        /// <summary>
        /// Used as the window caption and the large name label in FormSplash_Load and written to
        /// the log during registration, so it must be set before the form loads.
        /// </summary>
        private string appTitle = "";
        /// <summary>
        /// Passed only to the update notice; FormSplash_Load shows appTitle, not this value.
        /// </summary>
        private string appName = "";

        public ApplicationSplash()
        {
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Startup is driven from Load so it begins only once the form is being shown; the
            // progress text set next is cleared again in FormSplash_Load.
            this.Load += new EventHandler(FormSplash_Load);

            SetLabelText("Initializing UI Components...");

            // Do any component initialization required
            //
            Xceed.SmartUI.Licenser.LicenseKey = "YOUR-XCEED-SMARTUI-LICENSE-KEY";
            Xceed.Grid.Licenser.LicenseKey = "YOUR-XCEED-GRID-LICENSE-KEY";
            // Done with initializing
            //
        }

        #region DISPOSE

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ApplicationSplash));
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.lblVersion = new System.Windows.Forms.Label();
            this.lblCopyright = new System.Windows.Forms.Label();
            this.lblAppName = new System.Windows.Forms.Label();
            this.lblProgress = new System.Windows.Forms.Label();
            this.timerInitApp = new System.Timers.Timer();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.timerInitApp)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(352, 232);
            this.panel1.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel2.BackColor = System.Drawing.SystemColors.Window;
            this.panel2.Controls.Add(this.pictureBox1);
            this.panel2.Controls.Add(this.lblVersion);
            this.panel2.Controls.Add(this.lblCopyright);
            this.panel2.Controls.Add(this.lblAppName);
            this.panel2.Controls.Add(this.lblProgress);
            this.panel2.Location = new System.Drawing.Point(1, 1);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(350, 230);
            this.panel2.TabIndex = 0;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(258, 210);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(87, 14);
            this.pictureBox1.TabIndex = 8;
            this.pictureBox1.TabStop = false;
            // 
            // lblVersion
            // 
            this.lblVersion.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblVersion.Location = new System.Drawing.Point(25, 120);
            this.lblVersion.Name = "lblVersion";
            this.lblVersion.Size = new System.Drawing.Size(299, 24);
            this.lblVersion.TabIndex = 7;
            this.lblVersion.Text = "Version x.x.xx";
            this.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // lblCopyright
            // 
            this.lblCopyright.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblCopyright.Location = new System.Drawing.Point(25, 96);
            this.lblCopyright.Name = "lblCopyright";
            this.lblCopyright.Size = new System.Drawing.Size(299, 24);
            this.lblCopyright.TabIndex = 6;
            this.lblCopyright.Text = "Copyright 2017. IxneLia, Inc.";
            this.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // lblAppName
            // 
            this.lblAppName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblAppName.Font = new System.Drawing.Font("Arial", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblAppName.Location = new System.Drawing.Point(25, 33);
            this.lblAppName.Name = "lblAppName";
            this.lblAppName.Size = new System.Drawing.Size(299, 57);
            this.lblAppName.TabIndex = 5;
            this.lblAppName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblProgress
            // 
            this.lblProgress.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblProgress.Location = new System.Drawing.Point(25, 171);
            this.lblProgress.Name = "lblProgress";
            this.lblProgress.Size = new System.Drawing.Size(299, 24);
            this.lblProgress.TabIndex = 4;
            this.lblProgress.Text = "Splash Status Text Goes Here...";
            this.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // timerInitApp
            // 
            this.timerInitApp.Interval = 500;
            this.timerInitApp.SynchronizingObject = this;
            this.timerInitApp.Elapsed += new System.Timers.ElapsedEventHandler(this.timerInitApp_Elapsed);
            // 
            // ApplicationSplash
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(352, 232);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "ApplicationSplash";
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.timerInitApp)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region UI ACTION & STATE MANAGEMENT METHODS

        /// <summary>
        /// Each UI helper below follows one pattern: off the UI thread it calls Invoke with a
        /// delegate to itself, which blocks until the UI thread has run the else branch, so callers
        /// in InitApp resume only after the change is made.
        /// </summary>
        private delegate void ActivateUIDel();
        private void ActivateUI()
        {
            if(this.InvokeRequired)
            {
                ActivateUIDel del = new ActivateUIDel(ActivateUI);
                this.Invoke(del, new Object[] {});
            }
            else
            {
                // Brings the splash to the front so its progress text is visible while the
                // background stages run.
                Activate();
            }

        }

        private delegate void SetLabelTextDel(string text);
        /// <summary>
        /// Called directly on the UI thread from the constructor, and through Invoke from InitApp
        /// for each stage.
        /// </summary>
        private void SetLabelText(string text)
        {
            if(this.InvokeRequired)
            {
                SetLabelTextDel del = new SetLabelTextDel(SetLabelText);
                this.Invoke(del, new Object[] {text});
            }
            else
            {
                lblProgress.Text = text;
            }
        }

        private delegate void SetInitSuccessfullDel();
        private void SetInitSuccessfull()
        {
            if(this.InvokeRequired)
            {
                SetInitSuccessfullDel del = new SetInitSuccessfullDel(SetInitSuccessfull);
                this.Invoke(del);
            }
            else
            {
                // Setting DialogResult on a form shown modally ends its modal loop, so a caller
                // that shows it that way receives OK as the sign that every stage finished.
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        private delegate void SetInitFailedDel();
        private void SetInitFailed()
        {
            if(this.InvokeRequired)
            {
                SetInitFailedDel del = new SetInitFailedDel(SetInitFailed);
                this.Invoke(del);
            }
            else
            {
                // Abort tells the caller startup failed; StartupException then holds the exception
                // that stopped it.
                DialogResult = DialogResult.Abort;
                Close();
            }
        }

        private delegate void ExitApplicationDel();
        private void ExitApplication()
        {
            if(this.InvokeRequired)
            {
                ExitApplicationDel del = new ExitApplicationDel(ExitApplication);
                this.Invoke(del);
            }
            else
            {
                // Used when startup should stop without an error, such as a second instance, a
                // conflicting program or the update agent taking over; no DialogResult is set and
                // StartupException stays null.
                Application.Exit();
            }
        }
		#endregion
		
        #region GETTERS & SETTERS
        /// <summary>
        /// Meaningful only after the form closed with Abort; null otherwise.
        /// </summary>
        public System.Exception StartupException
        {
            get
            {
                return startupException;
            }
        }

        public string AppTitle
        {
            get
            {
                return appTitle;
            }
            set
            {
                appTitle=value;
            }
        }

        public string AppName
        {
            get
            {
                return appName;
            }
            set
            {
                appName = value;
            }
        }

        System.Drawing.Icon AppIcon
        {
            set
            {
                Icon = value;
            }
        }

        /// <summary>
        /// Process names the application refuses to start alongside; the property returns this same
        /// list, so callers add entries to it before the form loads.
        /// </summary>
        ArrayList conflictingApplications = new ArrayList();
        public ArrayList ConflictingApplications
        {
            get
            {
                return conflictingApplications;
            }
        }
		#endregion
		
        #region FORM EVENT HANDLERS
        private void FormSplash_Load(object sender, System.EventArgs e)
        {
            this.Text = appTitle;
            lblAppName.Text = appTitle;
            lblProgress.Text = "";
            // The version comes from the shared application state rather than from this form.
            lblVersion.Text = "Version " + IxneLiaApplication.AppVersion;
            CenterToScreen();
            // Starting a 500 ms timer instead of calling InitApp here lets Load return so the
            // splash can paint before the long work begins.
            StartInitApp();
        }

        private void StartInitApp()
        {
            timerInitApp.Enabled = true;
            timerInitApp.Start();
        }

        bool isCopyMacro = false;
        bool isMacAvalatAppPath = false;
        private void timerInitApp_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            // Stopping and disabling the timer first makes this handler run once, so only one
            // InitApp thread is ever started.
            timerInitApp.Stop();
            timerInitApp.Enabled = false;
            Thread thread = new Thread(new ThreadStart(InitApp));
            thread.Name = "InitApp";
            // A background thread does not keep the process alive if the UI exits while startup is
            // still running.
            thread.IsBackground = true;
            thread.Start();
        }

        /// <summary>
        /// Stage order matters: logging starts first so later stages can log, the instance and
        /// conflict checks run before anything is changed, and Word setup runs before registration
        /// and the update checks that use the Word startup folder.
        /// </summary>
        private void InitApp()
        {
            try
            {
                #region Set up basic defaults for IxneLiaApplication
                // For all other things, "this.InvokeRequired" should work
                //
                ActivateUI();
                Application.DoEvents();
                #endregion

                #region Log File
                // First of all start up logging
                //
                SetLabelText("Initializing Log...");
                // Logs go to Logs\Logfile.txt in a per-application folder under the common
                // application data folder; the level comes from the Log/LogLevel setting and
                // defaults to Detailed.
                IxneLiaApplication.logFile = new LogFile(System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "IxneLia\\" + 
					IxneLiaApplication.AppPathName + "\\Logs\\Logfile.txt"));
                IxneLiaApplication.logFile.Level = (LogFile.LogLevel)Config.getEnumSetting("Log", "LogLevel", typeof(LogFile.LogLevel), LogFile.LogLevel.Detailed);
                #endregion

                #region Check for other instances
                // Make sure this is the only instance allowed
                SetLabelText("Checking for other instances...");
                // Each early exit is followed by return so no later stage runs while the
                // application is shutting down.
                if (checkForOtherInstances())
                {
                    ExitApplication();
                    return;
                }
                #endregion

                #region Check for conflicting applications
                SetLabelText("Checking for conflicting applications...");
                if (checkForConflictingApplications())
                {
                    ExitApplication();
                    return;
                }
                #endregion

                #region Collect command line arguments
                SetLabelText("Collecting command line arguments...");
                // Arguments after the program path, kept on the shared application state for later
                // use.
                IxneLiaApplication.CommandLineArguments = getBatchFilesToOpen();
                #endregion

                #region Try to update self from updater
                SetLabelText("Updating IxneLia Update Agent...");
                IxneLia.SharedCode2.UpdateAgentUtil.updateUpdateAgentFromApp();
                #endregion

                #region Word stuff
                // Word is prepared only when the application asks for it through InitializeWord.
                if (IxneLiaApplication.InitializeWord)
                {
                    // Word Controller
					//
                    SetLabelText("Initializing Microsoft Word...");
                    DoWordStuffEventArgs doWordStuffArgs = new DoWordStuffEventArgs();
                    // DoWordStuff runs on the UI thread through Invoke, which waits, so the flags
                    // it sets on doWordStuffArgs can be read here as soon as it returns.
                    DoWordStuff(doWordStuffArgs);
                    // wordFound starts true and is cleared only when the installation check fails,
                    // so a refused close leaves it true and is caught by the next test.
                    if (!doWordStuffArgs.wordFound)
                    {
                        throw new Exception("Microsoft Word was not found on PC.");
                    }
                    if (doWordStuffArgs.refusedClose)
                    {
                        // User requsted exit from MS Word... Exit program
                        //
						throw new Exception("User refused to close Word");
                    }
                }
                #endregion

                #region Register
                // Use IxneLiaApplication static methods to register
                //
                SetLabelText("Registering Application...");
                // A registration failure shows a box and logs the details, then rethrows so the
                // outer catch ends startup with Abort.
                try
                {
                    Log.logEvent("Application title and version: " + appTitle + " - " + 
						                IxneLiaApplication.AppVersion);
                    IxneLiaApplication.RegisterApplication();
                }
                catch(Exception registerException)
                {
                    ShowMessageBox(IxneLiaApplication.AppTitle + " was unable to Register.", "Unable to register application.");
                    Log.logEvent("Unable to Register application:" + appTitle + " :- " + registerException.ToString());
                    throw registerException;
                }
                #endregion

                //Check for the macro file from AppDirectory and Set the status.
                string sourcePathMac = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "TELSARIXMacros.dot");
                // Include folder in the same per-application data folder as the log.
                string directoryPath = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "IxneLia\\" + 
					IxneLiaApplication.AppPathName + "\\Include");
                string validWordStartDir = null;

                // When the Word startup folder is unknown, validWordStartDir stays null and
                // File.Exists returns false for it, so a macro file beside the executable then
                // always marks the macro for copying.
                if (IxneLiaApplication.WordStartupDir != null)
                {
                    validWordStartDir = System.IO.Path.Combine(IxneLiaApplication.WordStartupDir, 
						"TELSARIXMacros.dot");
                }

                // Example: macro file beside the executable but absent from the Word startup
                // folder gives isMacAvalatAppPath = true and isCopyMacro = true.
                if (System.IO.File.Exists(sourcePathMac))
                {
                    isMacAvalatAppPath = true;
                    if (!(System.IO.File.Exists(validWordStartDir)))
                    {
                        isCopyMacro = true;
                    }
                }

                if (System.IO.Directory.Exists(directoryPath))
                {
                    // Only the first file GetFiles returns is checked; if it is missing from the
                    // Word startup folder, or that folder is unknown, the macro copy is flagged
                    // too.
                    if (System.IO.Directory.GetFiles(directoryPath).Length > 0)
                    {
                        string[] filepaths = System.IO.Directory.GetFiles(directoryPath);
                        string sourceFileName = System.IO.Path.GetFileName(filepaths[0].ToString());

                        if ((IxneLiaApplication.WordStartupDir == null) || 
                            !(System.IO.File.Exists(System.IO.Path.Combine(IxneLiaApplication.WordStartupDir, sourceFileName))))
                        {
                            isCopyMacro = true;
                        }
                    }
                }        

                #region Check for updates
                SetLabelText("Checking for Updates...");
                // A marker file named DisableUpdateAgent skips only the update check; the update
                // agent object is still created and stored.
                bool disableUpdates = 
                    File.Exists(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), 
						"IxneLia\\" + IxneLiaApplication.AppPathName + "\\DisableUpdateAgent"));
                IxneLiaApplication.UpdateAgent = 
                    new IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgent(AppTitle, IxneLiaApplication.AppVersion);
                if (!disableUpdates)
                {
                    try
                    {
                        // Only WebException is caught below, so a network failure just gets
                        // logged, while any other error reaches the outer catch and aborts
                        // startup.
                        if (IxneLiaApplication.UpdateAgent.IsUpdateAvailable())
                        {
                            bool exited;
							if (IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgentUtil.ShowUpdateNotice(
								AppName, false, false, this, out exited))
                            {// Attempt to launch update agent
								string strArguments = "";
                                // With no copy needed the argument is RegisterUpdateAgent; with a
                                // copy needed it is RegisterUpdateAgent if the macro file sits
                                // beside the executable, and empty if it does not.
                                if ((isCopyMacro == false) || (isMacAvalatAppPath == true))
                                {
                                    strArguments = "RegisterUpdateAgent";
                                }

                                // If the agent starts, this process exits so the agent can apply
                                // the update; if not, the user is warned and startup continues
                                // without the update.
                                if (IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgentUtil.LaunchUpdateAgent(strArguments))
                                {
                                    ExitApplication();
                                    return;
                                }
                                else
                                {
                                    ShowMessageBox("Update Agent was not found in this computer. " + 
										"You must install Update Agent before you can apply any updates.", "Update Agent not Found");
                                }
                            }
                        }
                    }
                    catch (System.Net.WebException webException)
                    {
                        Log.logEvent("Error while checking for updates:: " + webException.ToString());
                    }
                }
                #endregion

                // Runs after the update check and regardless of its result, launching the agent
                // with PostAction to place the macro; it follows the same launch-then-exit
                // pattern.
                if (isCopyMacro == true) //If the macro file is not found in Word Startup path.
                {
                    string strArguments = "PostAction"; // Attempt to launch UpdateAgent
                    if (IxneLia.SharedCodeCS.UpdateAgentLib.UpdateAgentUtil.LaunchUpdateAgent(strArguments))
                    {
                        ExitApplication();
                        return;
                    }
                    else
                    {
                        ShowMessageBox("Update Agent was not found in this computer. " + 
							"You must install Update Agent before you can apply any updates.", "Update Agent not Found");
                    }
                }

                #region Registration
                SetLabelText("Registering License...");
                // RegisterLicense has an empty body, so this stage only updates the progress text.
                RegisterLicense();
                #endregion

                #region Kill all unused word windows
                // After a one-second pause, any Word processes that AreAnyWordsRunning reports are
                // killed without asking, followed by another one-second pause.
                if (IxneLiaApplication.InitializeWord)
                {
                    // Give the server a few seconds to start itself up
                    //
                    Thread.Sleep(1000);

                    bool don_tcareClosedWord = IxneLia.SharedCode2.WordUtil.AreAnyWordsRunning();
                    if (don_tcareClosedWord)
                    {
                        IxneLia.SharedCode2.WordUtil.KillWordApplications();
                        Thread.Sleep(1000);
                    }
                }
                #endregion

                #region Web Service initialization
                if (IxneLiaApplication.InitializeTransWrapper)
                {
                    SetLabelText("Initializing Web Service client...");
                    // The web service client is created only when InitializeTransWrapper is set;
                    // otherwise TransWrapper is not assigned here.
                    IxneLiaApplication.TransWrapper = 
                        new IxneLia.SharedCodeCS.WebService.TransWrapper();
                }
                #endregion

                #region Intitialize email data
                SetLabelText("Initializing Email client...");
                Quiksoft.EasyMail.SMTP.License.Key = "YOUR-EASYMAIL-SMTP-LICENSE-KEY";

                // The mail settings go onto the shared SmtpServer object so later code can send
                // mail with them.
                IxneLiaApplication.SmtpServer.Name          = "mail.company.example";
                IxneLiaApplication.SmtpServer.Account       = "feedback@company.example"; 
                IxneLiaApplication.SmtpServer.Password      = "YOUR-SMTP-PASSWORD";
                IxneLiaApplication.SmtpServer.AuthMode      = SMTPAuthMode.SMTPPassword;
                #endregion

                #region Application initialization
                SetLabelText("Initializing " + IxneLiaApplication.AppTitle + "...");
                // The application's own initialization runs last, after every check and setting
                // above has been made.
                IxneLiaApplication.IxneLiaApplicationInstance.Initialize();
                #endregion

                // Done with all loading, close splash screen and start application
                //
                SetInitSuccessfull();
            }
            catch(Exception e)
            {
                // Every stage failure ends here: it is logged, kept for the caller through
                // StartupException, and the splash closes with Abort.
                IxneLia.SharedCode2.Log.logEvent("Error while initializing application:: " + e.ToString());
                startupException = e;
                SetInitFailed();
            }
        }

        private delegate void ShowMessageBoxDel(object sender, ShowMessageBoxEventArgs e);
        /// <summary>
        /// Packs the text into event args and passes them to the overload that marshals to the UI
        /// thread.
        /// </summary>
        private void ShowMessageBox(string text, string caption)
        {
            ShowMessageBoxEventArgs args = new ShowMessageBoxEventArgs();
            args.caption = caption;
            args.messageText = text;
            ShowMessageBox(this, args);
        }
        private void ShowMessageBox(object sender, ShowMessageBoxEventArgs e)
        {
            if(this.InvokeRequired)
            {
                ShowMessageBoxDel del = new ShowMessageBoxDel(ShowMessageBox);
                this.Invoke(del, new Object[] {sender, e});
            }
            else
            {
                // An empty caption falls back to the application title.
                MessageBox.Show(e.messageText, 
                    e.caption == "" ? IxneLiaApplication.AppTitle : e.caption,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error); 
            }
        }

        /// <summary>
        /// Returns the command-line arguments minus the program path. Example: app.exe a.txt b.txt
        /// gives [a.txt, b.txt]; app.exe alone gives an empty list.
        /// </summary>
        private ArrayList getBatchFilesToOpen()
        {
            string[] args = Environment.GetCommandLineArgs();

            ArrayList batchFiles = new ArrayList();

            if (args.Length > 1)
            {
                Boolean first = true;
                foreach (string arg in args)
                {
                    if (first)
                        first = false;
                    else
                        batchFiles.Add(arg);
                }
            }

            return batchFiles;
        }

        private class ShowMessageBoxEventArgs : System.EventArgs
        {
            public string messageText = "";
            public string caption = "";
        }

        /// <summary>
        /// Checks the names in order and stops at the first one running, showing a message and
        /// returning true so InitApp exits; an empty list returns false.
        /// </summary>
        private bool checkForConflictingApplications()
        {
            foreach(string app in conflictingApplications)
            {
                if(IxneLia.SharedCode2.WindowsUtil.isProcessRunning(app))
                {
                    MessageBox.Show("This application cannot start when " + app + " is running.",
                                    "Conflicting Application",MessageBoxButtons.OK,MessageBoxIcon.Information);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// When another instance is found, the message names file opening if arguments were passed
        /// and uses the information icon, otherwise the error icon; either way it returns true and
        /// the caller exits.
        /// </summary>
        private bool checkForOtherInstances()
        {
            if(IxneLia.SharedCodeCS.Util.WindowsUtil.OtherInstancesRunning())
            {
                IxneLia.SharedCode2.Log.logEvent("Another instance of this application is already running, exiting program.");

                if (getBatchFilesToOpen().Count > 0)
                {
                    MessageBox.Show(IxneLiaApplication.AppTitle + " is already running and cannot open another instance. "
                                    + "To open an associated file, open it from the instance that is already running.",
                        IxneLiaApplication.AppTitle + " Already Running.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information);
                }
                else
                {
                    MessageBox.Show(IxneLiaApplication.AppTitle + " is already running and cannot open another instance.",
                        IxneLiaApplication.AppTitle + " Already Running.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                }
                
                return true;
            }
            return false;
        }
        #endregion

        private void RegisterLicense()
        {
        }

        #region WORD CONTROLLER
        /// <summary>
        /// Results handed back from the UI thread; the defaults mean Word was found and the user
        /// did not refuse to close it.
        /// </summary>
        private class DoWordStuffEventArgs : System.EventArgs
        {
            public bool refusedClose = false;
            public bool wordFound = true;
        }
        private delegate void DoWordStuffDel(DoWordStuffEventArgs e);
        /// <summary>
        /// Order inside: ask before closing running Word instances, confirm Word is installed,
        /// create the controller, install the macro and templates if enabled, open Word, then start
        /// the cleanup thread; both failure paths return early with a flag set.
        /// </summary>
        private void DoWordStuff(DoWordStuffEventArgs e)
        {
            if(this.InvokeRequired)
            {
                DoWordStuffDel del = new DoWordStuffDel(DoWordStuff);
                this.Invoke(del, new object[] {e});
            }
            else
            {
                IxneLia.SharedCode2.Log.logEvent("Performing Word Checks...");

                // Check for all word windows
                //
                killWordInstances(e);
                if (e.refusedClose)
                {
                    // User requsted exit from MS Word... Exit program
                    //
                    return;
                }

                if (IxneLia.WordController2.WordControllerFactory.wordInstalled() == false)
                {
                    ShowMessageBox("A valid version of Microsoft Word was not found on this PC. Please install Microsoft Word " +
                        "before you begin using " + IxneLiaApplication.AppTitle, "MS Word Not Found");
                    e.wordFound = false;
                    return;
                }

                #region Setup Word Controller and install macro file
                IxneLiaApplication.WordController = IxneLia.WordController2.WordControllerFactory.getWordController();

                // The Word startup folder becomes the destination for the Include templates copied
                // below.
                string startupDirectory = IxneLiaApplication.WordController.getWordStartupDirectory();
                // Install macros if indicated
                if (IxneLiaApplication.InstallTelsarixMacros)
                {
                    // install telsarix macro file
                    try
                    {
                        // Failures installing the macro or copying templates are only logged, so
                        // startup continues without them.
                        IxneLiaApplication.WordController.installMacroFile(System.IO.Path.Combine(
							                                System.AppDomain.CurrentDomain.BaseDirectory, 
							                                "TELSARIXMacros.dot"));
                    }
                    catch (Exception exception)
                    {
                        Log.logEvent("Error installing TELSARIXMacros.dot - " + exception.Message);
                    }
                    // copy code-generated templates to Include directory
                    try
                    {
                        CopyIncludeTemplates(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Include"), startupDirectory);
                    }
                    catch (Exception exception)
                    {
                        Log.logEvent("Error copying templates from Include directory - " + exception.Message);
                    }
                }
                #endregion

                // Need to create an instance of MS Word 
                //
                IxneLiaApplication.WordController.openWordApplication();

                // Kick off thread that will kill MS Word instances left hanging... See 
                // IxneLia.WordController for more info.
                //
                IxneLiaApplication.WordController.BeginKillWordWindowsThread();
            }
        }

        /// <summary>
        /// Copies every file in sourceDirectory into destinationDirectory, overwriting files of the
        /// same name and logging each destination path.
        /// </summary>
        internal void CopyIncludeTemplates(string sourceDirectory, string destinationDirectory)
        {
            // Creating the source folder first means a missing folder gives an empty list and
            // copies nothing instead of failing in GetFiles.
            System.IO.Directory.CreateDirectory(sourceDirectory);
            string[] files;
            files = System.IO.Directory.GetFiles(sourceDirectory);
            foreach (string sourceFilePath in files)
            {
                string destinationFilePath = System.IO.Path.Combine(destinationDirectory, 
					IxneLia.SharedCode2.FileUtil.GetFileName(sourceFilePath));
                Log.logEvent("Copying file to Include directory - " + destinationFilePath);
                System.IO.File.Copy(sourceFilePath, destinationFilePath, true);
            }
        }

        /// <summary>
        /// Kill any word instances lingering around - these should no longer be lingering now that we use
        /// a work-around that does not require an Office Assitant DLL to be created when creating the
        /// instance using an invisible MS Word window.  Leaving the code in for just in case the work-around
        /// has a bug in it (not sure why it would/should, but w/e).
        /// </summary>
        private void killWordInstances(DoWordStuffEventArgs e)
        {
            bool wordRunning = IxneLia.SharedCode2.WordUtil.AreAnyWordsRunning();
            if (wordRunning)
            {
                // The default button is No, so pressing Enter keeps Word open and sets
                // refusedClose, which ends startup.
                DialogResult result = MessageBox.Show("All MS Word instances will now be closed.  You will lose all unsaved changes.  Do you wish to continue?", 
                    "Microsoft Word Instances Detected", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);

                if (result==DialogResult.Yes)
                    IxneLia.SharedCode2.WordUtil.KillWordApplications();
                else
                    e.refusedClose = true;
            }
        }
        #endregion

    }
}
