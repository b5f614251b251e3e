/*
 * Builds a report filter that restricts only accounts, adding each manager account's name as both
 * key and value. No status or user entry is added, and an empty account list sets
 * ReviewerAccountFoundFlag to false.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   public  class ReportQAManagementView : ReportView 
     {
        public ReportQAManagementView() : base() { }
         
        public ReportQAManagementView(int userId, KeyedList managerAccounts)
            : base()
          {             
             foreach(SuperTransAccount t  in managerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             if (Filter.AccountFilter.Count == 0)
             {
                 // The flag is only ever set to false here; with at least one account it keeps the
                 // value ReportView gave it.
                 Filter.ReviewerAccountFoundFlag = false;
             }           
        }    
	 }
}
