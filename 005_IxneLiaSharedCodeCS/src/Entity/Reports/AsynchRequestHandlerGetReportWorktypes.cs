/*
 * Supplies the worktype list for a ReportWorktypes owner. When remote use is off, it returns the
 * owner's local list. Otherwise it returns the owner's remote list, which it first fills through
 * TransWrapper, searching by the owner's trans account, if the owner reports that list as not yet
 * initialized.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using System.Collections;
	using IxneLia.SharedCodeCS.Util;
	using IxneLia.SharedCodeCS.WebService;

	/// <summary>
	/// Summary description for AsynchRequestHandlerGetReportWorktypes.
	/// </summary>
	public class AsynchRequestHandlerGetReportWorktypes : AsynchRequestHandler
	{
		public KeyedList Result;

		public ReportWorktypes ReportWorktypes;

		public override void DoCall()
		{
			if(!this.ReportWorktypes.UseRemoteList)
			{
				this.Result = this.ReportWorktypes.localReportWorktypes;
			}
			else
			{
				// A search is made only while the owner reports no initialized remote list;
				// otherwise the list already on the owner is returned as is.
				if(!this.ReportWorktypes.IsRemoteListInitialized)
				{
				
					ReportWorktypeSearchCriteria sc = new ReportWorktypeSearchCriteria();
					// The search is limited to a single account, the name of the owner's trans
					// account.
					sc.transAccounts = new string[1];
					sc.transAccounts[0] = this.ReportWorktypes.TransAccount.TransAccount.name;
					
					ArrayList wts = this.TransWrapper.SearchReportWorktypes( sc );

					// A fresh list replaces any earlier one, keyed by worktype name, with each
					// ReportWorktype wrapped in a SuperReportWorktype.
					this.ReportWorktypes.remoteList = new KeyedList();
					foreach(ReportWorktype worktype in wts)
						this.ReportWorktypes.remoteList.Add(worktype.name,new SuperReportWorktype(worktype));
				}

				this.Result = this.ReportWorktypes.remoteList;
			}

		}
	}
}
