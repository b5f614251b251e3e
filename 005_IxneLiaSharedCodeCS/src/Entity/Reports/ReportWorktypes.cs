/*
 * Holds the report worktypes of one trans account: a default worktype, a local list, and a remote
 * list inherited from LazyLoadedList. Loading is handed to an
 * AsynchRequestHandlerGetReportWorktypes, which reads this object's settings and stores the
 * fetched list back on it.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using IxneLia.SharedCodeCS.Entity.TransAccounts;
	using IxneLia.SharedCodeCS.Util;
	using IxneLia.SharedCodeCS.WebService;

	/// <summary>
	/// Summary description for ReportWorktypes.
	/// </summary>
	public class ReportWorktypes : LazyLoadedList
	{
		internal SuperTransAccount transAccount;
		public SuperTransAccount TransAccount
		{
			get{return this.transAccount;}
			set{this.transAccount		  = value;}
		}

		internal ReportWorktype defaultWorktype = null;
		public ReportWorktype DefaultWorktype
		{
			get{return this.defaultWorktype;}
			set{this.defaultWorktype	  = value;}
		}
		
		internal KeyedList localReportWorktypes = new KeyedList();
		public KeyedList LocalReportWorktypes
		{
			get{return this.localReportWorktypes;}
			set{this.localReportWorktypes = value;}
		}

		/// <summary>
		/// Drops the cached remote worktypes by setting remoteList to null.
		/// </summary>
		public override void ResetRemoteList()
		{
			this.remoteList = null;
		}

		/// <summary>
		/// Returns a handler that has not run yet, bound to this instance and to the
		/// TransAccountManager's shared wrapper; its DoCall fills and returns this instance's
		/// lists.
		/// </summary>
		public override AsynchRequestHandler GetList()
		{
			AsynchRequestHandlerGetReportWorktypes getter = new AsynchRequestHandlerGetReportWorktypes();
			getter.TransWrapper = Managers.TransAccountManager.transWrapper;
			getter.ReportWorktypes = this;
			return getter;
		}
	}
}
