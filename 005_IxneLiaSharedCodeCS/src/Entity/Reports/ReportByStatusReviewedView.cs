/*
 * Narrows the report view's filter to status Reviewed and to the names of the manager's trans
 * accounts, each name serving as key and value; the parameterless constructor adds neither.
 */
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   /// <summary>
   /// The QA management view narrowed to reports reviewed (status "Reviewed") in the manager's accounts.
   /// </summary>
   public  class ReportByStatusReviewedView : ReportView 
     {
        public ReportByStatusReviewedView() : base() { }
         
        public ReportByStatusReviewedView(int userId, KeyedList managerAccounts)
            : base()
          {
             Filter.StatusFilter.Add(SuperReport.ReportStatusReviewed, SuperReport.ReportStatusReviewed);
             foreach(SuperTransAccount t  in managerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             // An empty managerAccounts list leaves no account filter, so ReviewerAccountFoundFlag
             // is set false.
             if (Filter.AccountFilter.Count == 0)
             {
                 Filter.ReviewerAccountFoundFlag = false;
             }
          }    
	 }
}
