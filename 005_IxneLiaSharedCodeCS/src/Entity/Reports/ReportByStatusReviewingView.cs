/*
 * Narrows the report view's filter to status Reviewing and to the names of the manager's trans
 * accounts, each name serving as key and value; the parameterless constructor adds neither.
 */
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   /// <summary>
   /// The QA management view narrowed to reports under review (status "Reviewing") in the manager's accounts.
   /// </summary>
   public  class ReportByStatusReviewingView : ReportView 
     {
        public ReportByStatusReviewingView() : base() { }
         
        public ReportByStatusReviewingView(int userId, KeyedList managerAccounts)
            : base()
          {
             Filter.StatusFilter.Add(SuperReport.ReportStatusReviewing, SuperReport.ReportStatusReviewing);
             foreach(SuperTransAccount t  in managerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             // With zero manager accounts nothing is added to the account filter, and
             // ReviewerAccountFoundFlag is set false to mark it.
             if (Filter.AccountFilter.Count == 0)
             {
                 Filter.ReviewerAccountFoundFlag = false;
             }
          }    
	 }
}
