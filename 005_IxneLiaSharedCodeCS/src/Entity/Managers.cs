/*
 * Static registry that owns one instance of each feature manager, plus the signed-in account and
 * some download counters. Callers set the Enabled flags first. Initialize then creates each
 * enabled manager in dependency order and links the ones that share state. Grind passes a download
 * batch to the enabled managers, and Destroy tears them all down. The authentication and password
 * helpers build request objects around the shared TransWrapper. The authentication requests write
 * the outcome back into UserAccount, which backs Username and UserId.
 */
using System;
using System.Net.NetworkInformation;
using System.Xml.Serialization;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

using IxneLia.SharedCodeCS.Entity.Announcements;
using IxneLia.SharedCodeCS.Entity.Billing;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.InterceptThreshold;
using SharedCodeCS.Entity.Orders;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.SearchResults;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Voices;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity
{
	/// <summary>
	/// Summary description for Managers.
	/// </summary>
	public class Managers
	{ 
		public Managers()
		{ }

		#region Variables
		/// <summary>
		/// Created by Initialize and handed to every authentication and password request, so those
		/// helpers only work after Initialize.
		/// </summary>
		private static TransWrapper transWrapper = null;
		private static int edition;
		private static Account userAccount;
		private static TransAccountManager transAccountManager;
		/// <summary>
		/// Each Enabled flag is read by Initialize to decide whether to create its manager, so it
		/// must be set before Initialize is called. Destroy resets to false every flag whose
		/// manager exists.
		/// </summary>
		private static bool transAccountManagerEnabled;
		private static BillingManager billingManager;
		private static bool billingManagerEnabled;
		private static InterceptManager interceptManager;
		private static bool interceptManagerEnabled;
		private static ReportManager reportManager;
		private static bool reportManagerEnabled;
		private static VoiceManager voiceManager;
		private static bool voiceManagerEnabled;
		private static AnnouncementManager announcementManager;
		private static bool announcementManagerEnabled;
		private static DownloadManager downloadManager;
		private static bool downloadManagerEnabled;
		private static SearchResultManager searchResultManager;
		private static bool searchResultManagerEnabled;
		private static OrdersManager ordersManager;
		private static bool orderManagerEnabled;

		/// <summary>
		/// These counters are overwritten by getTotalCount at the start of every Grind. Between
		/// grinds they keep the last batch's values.
		/// </summary>
		private static int voiceCount = 0;
		private static int qAReportCount = 0;
		private static int qaManagementReportCount = 0;
		private static int rejectedReportCount = 0;
		private static int newWorlTypeVoicesCount = 0;
		#endregion

		#region Properties
		public static int Edition
		{
			get { return edition; }
			set { edition = value; }
		}
		public static Account UserAccount
		{
			get 
			{
				return userAccount; 
			}
			set 
			{
				userAccount = value;
			}
		}
		/// <summary>
		/// What is the username of this user
		/// </summary>
		public static string Username
		{
			get 
			{
				// With no signed-in account this returns null instead of throwing.
				if (userAccount == null)
				{
					return null;
				}
				else
				{
					return userAccount.username;
				}
			}
		}

		/// <summary>
		/// The user name for this manager
		/// </summary>
		internal static string username
		{
			set 
			{
				// Creates an Account on first use, so the username can be set before any
				// authentication has filled UserAccount.
				if (userAccount == null)
				{
					userAccount = new Account();
				}
				userAccount.username = value;
			}
		}

		/// <summary>
		/// The user id for this manager
		/// </summary>
		public static int UserId
		{
			get 
			{
				// -1 is the value reported when no account exists. Callers can test for it instead
				// of checking for null.
				if (userAccount == null)
				{
					return -1;
				}
				else
				{
					return userAccount.accountId;
				}
		
			}
		}
		/// <summary>
		/// The user id for this manager
		/// </summary>
		public static int userId
		{
			set 
			{
				// Creates the Account lazily, the same way the username setter does. A later
				// successful authentication replaces the whole object.
				if (userAccount == null)
				{
					userAccount = new Account();
				}
				userAccount.accountId = value;
			}
		}
		/// <summary>
		/// Accessor for the transaccount manager
		/// </summary>
		public static TransAccountManager TransAccountManager 
		{
			get 
			{
				return transAccountManager;
			}
		}
		public static bool TransAccountManagerEnabled
		{
			get {return transAccountManagerEnabled;}
			set {transAccountManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the billing manager
		/// </summary>
		public static BillingManager BillingManager 
		{
			get 
			{
				return billingManager;
			}
		}
		public static bool BillingManagerEnabled
		{
			get {return billingManagerEnabled;}
			set {billingManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the intercept manager
		/// </summary>
		public static InterceptManager InterceptManager 
		{
			get 
			{
				return interceptManager;
			}
		}
		public static bool InterceptManagerEnabled
		{
			get {return interceptManagerEnabled;}
			set {interceptManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the report manager
		/// </summary>
		public static ReportManager ReportManager 
		{
			get 
			{
				return reportManager;
			}
		}
		public static bool ReportManagerEnabled
		{
			get {return reportManagerEnabled;}
			set {reportManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the voice manager
		/// </summary>
		public static VoiceManager VoiceManager 
		{
			get 
			{
				return voiceManager;
			}
		}
		public static bool VoiceManagerEnabled
		{
			get {return voiceManagerEnabled;}
			set {voiceManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the announcement manager
		/// </summary>
		public static AnnouncementManager AnnouncementManager 
		{
			get 
			{
				return announcementManager;
			}
		}
		public static bool AnnouncementManagerEnabled
		{
			get {return announcementManagerEnabled;}
			set {announcementManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the download manager
		/// </summary>
		public static DownloadManager DownloadManager 
		{
			get 
			{
				return downloadManager;
			}
		}
		public static bool DownloadManagerEnabled
		{
			get {return downloadManagerEnabled;}
			set {downloadManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the search result manager
		/// </summary>
		public static SearchResultManager SearchResultManager 
		{
			get 
			{
				return searchResultManager;
			}
		}
		public static bool SearchResultManagerEnabled
		{
			get {return searchResultManagerEnabled;}
			set {searchResultManagerEnabled = value;}
		}
		/// <summary>
		/// Accessor for the order manager
		/// </summary>
		public static OrdersManager OrdersManager
		{
			get 
			{
				return ordersManager;
			}
		}
		public static bool OrderManagerEnabled
		{
			get {return orderManagerEnabled;}
			set {orderManagerEnabled = value;}
		}
		public static int VoiceCount 
		{
			get 
			{
				return voiceCount;
			}
			set 
			{
				voiceCount = value;
			}
		}

		/// <summary>
		/// QA Report Count
		/// </summary>
		public static int QAReportCount 
		{
			get 
			{
				return qAReportCount;
			}
			set 
			{
				qAReportCount = value;
			}
		}
		/// <summary>
		/// QA Management Report Count
		/// </summary>
		public static int QaManagementReportCount 
		{
			get 
			{
				return qaManagementReportCount;
			}
			set 
			{
				qaManagementReportCount = value;
			}
		}
		/// <summary>
		/// Rejected Report Count
		/// </summary>
		public static int RejectedReportCount 
		{
			get 
			{
				return rejectedReportCount;
			}
			set 
			{
				rejectedReportCount = value;
			}
		}

		/// <summary>
		/// New Voices Count
		/// </summary>
		public static int NewWorlTypeVoicesCount 
		{
			get 
			{
				return newWorlTypeVoicesCount;
			}
			set 
			{
				newWorlTypeVoicesCount = value;
			}
		}

		#endregion

		#region Methods
		/// <summary>
		/// method used for downloading
		/// </summary>
		/// <param name="downloadBatch"></param>
		public static void Grind(DownloadBatch downloadBatch)
		{
			// The counters are copied before any manager runs, so every manager sees this batch's
			// totals.
			getTotalCount(downloadBatch);
			// Runs in a fixed order: trans account, report, voice, then announcement. Each manager
			// used here must already have been created by Initialize; a flag switched on
			// afterwards leaves its field null.
			if (TransAccountManagerEnabled)
			{
				Log.logEvent("Grind:: Begin TransAccount Manager Grind");
				transAccountManager.Grind(downloadBatch);	
				Log.logEvent("Grind:: End TransAccount Manager Grind");
			}
			if (ReportManagerEnabled)
			{
				Log.logEvent("Grind:: Begin Report Manager Grind");
				reportManager.Grind(downloadBatch);	
				Log.logEvent("Grind:: End Report Manager Grind");
			}
			if (VoiceManagerEnabled)
			{
				Log.logEvent("Grind:: Begin Voice Manager Grind");
				voiceManager.Grind(downloadBatch);	
				Log.logEvent("Grind:: End Voice Manager Grind");
			}
			if (AnnouncementManagerEnabled)
			{
				Log.logEvent("Grind:: Begin Announcement Manager Grind");
				announcementManager.Grind(downloadBatch);	
				Log.logEvent("Grind:: End Announcement Manager Grind");
			}
		}
		/// <summary>
		/// method used for downloading
		/// </summary>
		/// <param name="downloadBatch"></param>
		public static void getTotalCount(DownloadBatch downloadBatch)
		{
			VoiceCount = downloadBatch.VoiceCount;
			RejectedReportCount = downloadBatch.RejectedReportCount;
			QAReportCount = downloadBatch.QAReportCount;
			QaManagementReportCount = downloadBatch.QaManagementReportCount;
		}


		static public void Initialize()
		{
			// The shared-authentication setting is static on TransWrapper and is set before any
			// wrapper is created, including the ones each manager makes.
			TransWrapper.UseSharedAuthentication = true;
			transWrapper = new TransWrapper();
			
			// TransAccountManager should be first because
			// many other managers depend upon it.
			if (transAccountManagerEnabled)
			{
				transAccountManager = new TransAccountManager();
				transAccountManager.Initialize();
			}

			// create and initialize the report manager
			if (reportManagerEnabled)
			{
				// The report manager is handed the trans account manager instance, so it cannot be
				// built when that flag is off. It throws instead of continuing with a null
				// reference.
				if (transAccountManagerEnabled != true)
				{
					throw new Exception("ReportManager requires TransAccountManager");
				}
				reportManager = new ReportManager();
				reportManager.transAccountManager = transAccountManager;
				reportManager.Initialize();
			}

			// create and initialize the billing manager
			if (billingManagerEnabled)
			{
				billingManager = new BillingManager();
				billingManager.Initialize();
			}

			// create and initialize the intercept manager
			if (interceptManagerEnabled)
			{
				interceptManager = new InterceptManager();
				interceptManager.Initialize();
			}

			if (voiceManagerEnabled)
			{
				if (transAccountManagerEnabled != true)
				{
					throw new Exception("VoiceManager requires TransAccountManager");
				}
				// Only the flag is checked here. The download manager object is created further
				// down, after the voice manager.
				if (downloadManagerEnabled != true)
				{
					throw new Exception("VoiceManager requires DownloadManager");
				}
				voiceManager = new VoiceManager();
				voiceManager.transAccountManager = transAccountManager;
				voiceManager.Initialize();
			}
				// Runs only after both managers exist. It gives the report submitter the voice
				// manager's currently selected view.
				if (reportManagerEnabled && voiceManagerEnabled)
				{
					reportManager.ReportSubmitter.VoiceView = voiceManager.SelectedView;
				}
			
			// create and initialize the announcement manager
			if (announcementManagerEnabled)
			{
				announcementManager = new AnnouncementManager();
				announcementManager.Initialize();
			}

			// create and initialize the download manager
			if (downloadManagerEnabled)
			{
				downloadManager = new DownloadManager();
				downloadManager.Initialize();
			}
			// create the search result manager
			if (searchResultManagerEnabled)
			{
				// Unlike the other managers, this one is only constructed here; Initialize is not
				// called on it.
				searchResultManager = new SearchResultManager();
			}
			// create and initialize the order manager
			if (orderManagerEnabled)
			{
				ordersManager = new OrdersManager();
				ordersManager.Initialize();
			}
		}

		static public void Destroy()
		{
			// Each block calls the manager's Destroy, clears the reference and turns its flag off.
			// Calling Initialize again therefore requires the flags to be set again first. The
			// shared transWrapper and the counters are left as they are.
			if (transAccountManager != null)
			{
				transAccountManager.Destroy();
				transAccountManager = null;
				transAccountManagerEnabled = false;
			}
			if (reportManager != null)
			{
				reportManager.Destroy();
				reportManager = null;
				reportManagerEnabled = false;
			}
			if (billingManager != null)
			{
				billingManager.Destroy();
				billingManager = null;
				billingManagerEnabled = false;
			}
			if (interceptManager != null)
			{
				interceptManager.Destroy();
				interceptManager = null;
				interceptManagerEnabled = false;
			}
			if (voiceManager != null)
			{
				voiceManager.Destroy();
				voiceManager = null;
				voiceManagerEnabled = false;
			}
			if (announcementManager != null)
			{
				announcementManager.Destroy();
				announcementManager = null;
				announcementManagerEnabled = false;
			}
			if (downloadManager != null)
			{
				downloadManager.Destroy();
				downloadManager = null;
				downloadManagerEnabled = false;
			}
			if (searchResultManager != null)
			{
				searchResultManager.Destroy();
				searchResultManager = null;
				searchResultManagerEnabled = false;
			}
			if (ordersManager != null)
			{
				ordersManager.Destroy();
				ordersManager = null;
				orderManagerEnabled = false;
			}
			userAccount = null;
		}

		/// <summary>
		/// Returns an unstarted request bound to the shared wrapper. The caller decides how to run
		/// it, and the outcome lands in UserAccount when its DoCall runs.
		/// </summary>
		public static AsynchRequestHandlerAuthenticate AuthenticateAsynch(string _username, string _password)
		{
			AsynchRequestHandlerAuthenticate request = new AsynchRequestHandlerAuthenticate();
			request.Username = _username;
			request.Password = _password;
			request.transWrapper = transWrapper;
			return request;
		}
		public static AsynchRequestHandlerAuthenticateEx AuthenticateExAsynch(string _username, string _password)
		{
			AsynchRequestHandlerAuthenticateEx request = new AsynchRequestHandlerAuthenticateEx();
			request.Username = _username;
			request.Password = _password;
			request.transWrapper = transWrapper;
			return request;
		}

		/// <summary>
		/// Runs the request's DoCall on the calling thread and blocks until it returns. A
		/// cancellation therefore surfaces here as a RequestCancelledException.
		/// </summary>
		public static bool Authenticate(string _username, string _password)
		{
			AsynchRequestHandlerAuthenticate request = AuthenticateAsynch(_username, _password);
			request.DoCall();
			return request.Result;
		}

		
		/// <summary>
		/// Like the Ex variant, this only builds the request. Nothing talks to the server until the
		/// returned request is run.
		/// </summary>
		public static AsynchRequestHandlerChangePassword ChangePassword(
			string username, 
			string currentPassword,
			string newPassword)
		{
			AsynchRequestHandlerChangePassword request = new AsynchRequestHandlerChangePassword();
			request.Username = username;
			request.CurrentPassword = currentPassword;
			request.NewPassword = newPassword;			
			request.TransWrapper = transWrapper;
			return request;
		}
		
		public static AsynchRequestHandlerChangePasswordEx ChangePasswordEx(
			Account account,
			string newPassword)
		{
			AsynchRequestHandlerChangePasswordEx request = new AsynchRequestHandlerChangePasswordEx();
			request.Account = account;
			request.NewPassword = newPassword;			
			request.TransWrapper = transWrapper;
			return request;
		}
		#endregion
	}

	/// <summary>
	/// Authenticates and then replaces Managers.UserAccount: the server's account on success, null
	/// on failure. A successful sign-in therefore discards any Account built earlier through the
	/// username or userId setters.
	/// </summary>
	public class AsynchRequestHandlerAuthenticate : AsynchRequestHandler
	{
		public string Username;
		public string Password;
		public bool Result;

		public override void DoCall()
		{
			Result = TransWrapper.Authenticate(Username, Password, null);
			// Cancellation is checked only after the server call returns. Throwing here leaves
			// UserAccount unchanged, even though Result has already been set.
			if (this.Status == Statuses.Cancelling)
				throw new Util.RequestCancelledException();
			if (Result)
			{
				Managers.UserAccount = TransWrapper.GetUserAccount();
			}
			else
			{
			Managers.UserAccount = null;
			}
		}
	}

	public class AsynchRequestHandlerChangePassword : AsynchRequestHandler
	{
		public string Username;
		public string CurrentPassword;
		public string NewPassword;
		public bool Result;
		public override void DoCall()
		{
			Result = TransWrapper.ChangePassword(Username, CurrentPassword, NewPassword);
		}
	}

	/// <summary>
	/// Same flow as the plain authenticate request, but the service returns an integer instead of a
	/// bool.
	/// </summary>
	public class AsynchRequestHandlerAuthenticateEx : AsynchRequestHandler
	{
		public string Username;
		public string Password;
		public int Result;

		public override void DoCall()
		{
			Result = TransWrapper.AuthenticateEx(Username, Password, null);
			if (this.Status == Statuses.Cancelling)
				throw new Util.RequestCancelledException();
			// The code treats any positive value, or exactly -101, as signed in and loads the
			// account. Zero and every other negative value clear UserAccount.
			if ((Result > 0) || (Result == -101))
			{
				Managers.UserAccount = TransWrapper.GetUserAccount();
			}
			else
			{
				Managers.UserAccount = null;
			}
		}
	}
	/// <summary>
	/// Passes the whole Account instead of a username and current password. Result holds the
	/// service's bool reply.
	/// </summary>
	public class AsynchRequestHandlerChangePasswordEx : AsynchRequestHandler
	{
		public Account Account;
		public string NewPassword;
		public bool Result;
		public override void DoCall()
		{
			Result = TransWrapper.ChangePasswordEx(this.Account, NewPassword);
		}
	}
}
