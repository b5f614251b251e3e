/*
 * Narrows the report view's filter to status Reviewed and to the manager's trans-account names,
 * each name used as both key and value; the parameterless constructor adds neither.
 */
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   /// <summary>
   /// The QA management view narrowed to reports awaiting review (status "Review") in the manager's accounts.
   /// </summary>
   public  class ReportByStatusReviewView : ReportView 
     {
        public ReportByStatusReviewView() : base() { }
         
        public ReportByStatusReviewView(int userId, KeyedList managerAccounts)
            : base()
          {
             Filter.StatusFilter.Add(SuperReport.ReportStatusReview, SuperReport.ReportStatusReview);
             foreach(SuperTransAccount t  in managerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             // When the manager has no accounts, the account filter stays empty and
             // ReviewerAccountFoundFlag is cleared instead.
             if (Filter.AccountFilter.Count == 0)
             {
                 Filter.ReviewerAccountFoundFlag = false;
             }
          }    
	 }
}
