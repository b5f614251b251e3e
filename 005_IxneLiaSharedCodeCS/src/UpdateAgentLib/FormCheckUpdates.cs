/*
 * Shows a small modal dialog that checks once for an application update on a background thread,
 * while a timer-driven progress bar counts toward a timeout. ShowDialog stores the title, version
 * and cluster URL, and the Load handler validates them and starts both the timer and the worker.
 * The worker hands its outcome back to the UI thread through ProcessResult. Whichever finishes
 * first decides the DialogResult: the timer closes the dialog with Abort when the bar fills, and a
 * result that arrives after the form is hidden is dropped.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.UpdateAgentLib
{
	public class FormCheckUpdates : System.Windows.Forms.Form
	{
		private string _appTitle = "";
		private string _currentVersion = "";
		private string _clusterUrl = "";
		private System.Threading.Thread checkUpdateThread;

		#region "CheckUpdateResultEventArgs"
		/// <summary>
		/// Carries the worker thread's outcome to ProcessResult; ErrorMsg is filled only for Error.
		/// </summary>
		protected class CheckUpdateResultEventArgs
		{
			private ResultType _result;
			private string _errorMsg;
			private Exception _ex;

			public enum ResultType
			{
				Yes,
				No,
				Error
			}

			public ResultType Result
			{
				get
				{
					return _result;
				}
				set
				{
					_result = value;
				}
			}

			public string ErrorMsg
			{
				get
				{
					return _errorMsg;
				}
				set
				{
					_errorMsg = value;
				}
			}

			public Exception Ex
			{
				get
				{
					return _ex;
				}
				set
				{
					_ex = value;
				}
			}
		}
		#endregion

		/// <summary>
		/// Delegate type used to re-enter ProcessResult on the UI thread through Control.Invoke.
		/// </summary>
		private delegate void ProcessResultDel(object sender, CheckUpdateResultEventArgs e);

		public FormCheckUpdates()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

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

		/// <summary>
		/// The fields must be set before base.ShowDialog, because showing the form raises Load,
		/// which rejects blank values.
		/// </summary>
		public DialogResult ShowDialog(string appTitle, string currentVersion, string clusterUrl)
		{
			_appTitle = appTitle;
			_currentVersion = currentVersion;
			_clusterUrl = clusterUrl;

			return base.ShowDialog();
		}

		#region Windows Form Designer generated code
		internal System.Windows.Forms.Button cmdCancel;
		internal System.Windows.Forms.ProgressBar progbarCheckProgress;
		internal System.Windows.Forms.Label Label1;
		internal System.Windows.Forms.Timer timerUpdateProgressBar;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.progbarCheckProgress = new System.Windows.Forms.ProgressBar();
			this.Label1 = new System.Windows.Forms.Label();
			this.timerUpdateProgressBar = new System.Windows.Forms.Timer(this.components);
			this.SuspendLayout();
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdCancel.Location = new System.Drawing.Point(239, 36);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(74, 24);
			this.cmdCancel.TabIndex = 107;
			this.cmdCancel.Text = "Ca&ncel";
			// 
			// progbarCheckProgress
			// 
			this.progbarCheckProgress.Location = new System.Drawing.Point(5, 38);
			this.progbarCheckProgress.Name = "progbarCheckProgress";
			this.progbarCheckProgress.Size = new System.Drawing.Size(222, 18);
			this.progbarCheckProgress.TabIndex = 106;
			// 
			// Label1
			// 
			this.Label1.Location = new System.Drawing.Point(5, 8);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(309, 23);
			this.Label1.TabIndex = 105;
			this.Label1.Text = "Connecting to server to check updates...";
			this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// timerUpdateProgressBar
			// 
			this.timerUpdateProgressBar.Tick += new System.EventHandler(this.timerUpdateProgressBar_Tick);
			// 
			// FormCheckUpdates
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(318, 68);
			this.ControlBox = false;
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.progbarCheckProgress);
			this.Controls.Add(this.Label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "FormCheckUpdates";
			this.ShowInTaskbar = false;
			this.Text = "Checking for Updates";
			this.Load += new System.EventHandler(this.FormCheckUpdates_Load);
			this.ResumeLayout(false);

		}
		#endregion

		#region "Members"
		public string ApplicationTitle
		{
			get
			{
				return _appTitle;
			}
			set
			{
				_appTitle = value;
			}
		}

		public string CurrentVersion
		{
			get
			{
				return _currentVersion;
			}
			set
			{
				_currentVersion = value;
			}
		}

		public string ClusterUrl
		{
			get
			{
				return _clusterUrl;
			}
			set
			{
				_clusterUrl = value;
			}
		}
		#endregion

		#region "Methods"
		/// <summary>
		/// Runs when the dialog is first shown; a blank title, version or URL throws here before
		/// the timer or the worker is started.
		/// </summary>
		private void FormCheckUpdates_Load(object sender, System.EventArgs e)
		{
			if (ApplicationTitle == "") throw new Exception("Application title cannot be blank");
			if (CurrentVersion == "") throw new Exception("Version number cannot be blank");
			if (ClusterUrl == "") throw new Exception("Cluster Url cannot be blank");

			// The bar counts in timer-interval units, so it fills after Maximum divided by
			// Interval ticks; for example, a Maximum of 5000 with an Interval of 100 fills after
			// 50 ticks.
			progbarCheckProgress.Maximum = (int)IxneLia.SharedCode2.UpdateAgentUtil.WebConnTimeOut;
			progbarCheckProgress.Minimum = 0;

			// Center form
			CenterToParent();

			//Set the cancel button
			CancelButton = cmdCancel;

			// The timer starts before the worker so that the timeout covers the whole check,
			// including thread start-up.
			StartProgressBar();
			BeginCheckForUpdates();
		}

		private void StartProgressBar()
		{
			progbarCheckProgress.Value = 0;
			timerUpdateProgressBar.Start();
		}

		private void StopProgressBar()
		{
			timerUpdateProgressBar.Stop();
			progbarCheckProgress.Value = progbarCheckProgress.Maximum;
			// Sleep runs on the UI thread here, holding the dialog for half a second before the
			// result message box is shown.
			System.Threading.Thread.Sleep(500);
		}

		private void timerUpdateProgressBar_Tick(object sender, EventArgs e)
		{
			// Once the bar has reached Maximum the check is treated as timed out: the dialog
			// closes with Abort, and any later result is ignored by ProcessResult's Visible test.
			if (progbarCheckProgress.Value >= progbarCheckProgress.Maximum)
			{
				DialogResult = DialogResult.Abort;

				timerUpdateProgressBar.Stop();
				Close();
			}

			// Increment clamps at Maximum, so the call made after Close leaves the value
			// unchanged.
			progbarCheckProgress.Increment(timerUpdateProgressBar.Interval);
		}

		/// <summary>
		/// Runs first on the worker thread; Invoke blocks the worker until the UI-thread call
		/// returns, including any message box shown there.
		/// </summary>
		private void ProcessResult(object sender, CheckUpdateResultEventArgs e)
		{
			try
			{
				if (this.InvokeRequired)
				{
					ProcessResultDel proc = new ProcessResultDel(ProcessResult);
					this.Invoke(proc, new object[]{sender, e});
				}
				else
				{
					// After a timeout close the form is no longer visible, so a late result shows
					// nothing and leaves DialogResult as Abort.
					if (!this.Visible) return;

					StopProgressBar();
					switch(e.Result)
					{
						case CheckUpdateResultEventArgs.ResultType.No:
							DialogResult = DialogResult.No;

							MessageBox.Show("The application is up-to-date. There are no new updates available.", "Application is Up-to-Date", MessageBoxButtons.OK, MessageBoxIcon.Information);
						break;
						case CheckUpdateResultEventArgs.ResultType.Yes:
							// For Yes the dialog result is the user's own Yes or No answer, so a
							// caller sees No both for "no updates" and for a declined update.
							DialogResult = MessageBox.Show("There is at least one update available for this application. It is highly recommended that you apply the latest updates. \nWould you like to update the application now?", "Update Available", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
						break;
						case CheckUpdateResultEventArgs.ResultType.Error:
							DialogResult = DialogResult.Abort;

							MessageBox.Show("Unexpected error while checking for updates. " + e.ErrorMsg, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
						break;
					}
					Close();
				}
			}
			catch (Exception ex)
			{
				// Exceptions here, such as Invoke failing once the form's handle is gone, are only
				// written to the console.
				Console.WriteLine(ex.ToString());
			}		
		}
		#endregion

		#region Check Update Wrapper
		/// <summary>
		/// A background thread does not keep the process alive if the application exits while the
		/// check is still running.
		/// </summary>
		private void BeginCheckForUpdates()
		{
			checkUpdateThread = new System.Threading.Thread(new System.Threading.ThreadStart(CheckForUpdates));
			checkUpdateThread.Name = "ManualUpdateCheck";
			checkUpdateThread.IsBackground = true;

			checkUpdateThread.Start();
		}

		/// <summary>
		/// The finally block hands exactly one result to ProcessResult per run, whether the check
		/// returned or threw.
		/// </summary>
		private void CheckForUpdates()
		{
			CheckUpdateResultEventArgs args = new CheckUpdateResultEventArgs();
            try
			{
				// The check uses IxneLiaApplication.AppName; ApplicationTitle only appears in the
				// log message.
				if (IxneLia.SharedCode2.UpdateAgentUtil.isPatchAvailable(IxneLiaApplication.AppName, CurrentVersion, ClusterUrl))
				{
					args.Result = CheckUpdateResultEventArgs.ResultType.Yes;
				}
				else   
				{
					args.Result = CheckUpdateResultEventArgs.ResultType.No;
				}
			}
			catch (Exception ex)
			{
				args.Result = CheckUpdateResultEventArgs.ResultType.Error;
				// The full exception text, stack trace included, is appended to the warning box
				// message.
				args.ErrorMsg = ex.ToString();

				string msg = "Unexpected error while checking for updates. App: " + ApplicationTitle + "; Version: " + CurrentVersion + "; ClusterUrl: " + ClusterUrl + ":: " + ex.ToString();
				IxneLia.SharedCode2.Log.logEvent(msg);
			}
			finally
			{
				ProcessResult(checkUpdateThread, args);
			}
		}
		#endregion
	}

	public partial class FormCheckUpdatesTest
	{
	}
}
