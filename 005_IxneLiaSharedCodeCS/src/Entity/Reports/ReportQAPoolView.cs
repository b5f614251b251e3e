/*
 * Builds a report filter for status Review within the given reviewer accounts, adding each account
 * name as both key and value. No MT or QA reviewer entry is added.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   public  class ReportQAPoolView : ReportView 
     {
        public ReportQAPoolView() : base() { }
         
        public ReportQAPoolView(int userId, KeyedList qaReviewerAccounts)
            : base()
          {
             Filter.StatusFilter.Add(SuperReport.ReportStatusReview, SuperReport.ReportStatusReview);            
             foreach(SuperTransAccount t  in qaReviewerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             if (Filter.AccountFilter.Count == 0)
             {
                 // Set only when no account was added; otherwise the flag keeps whatever value
                 // ReportView gave it.
                 Filter.ReviewerAccountFoundFlag = false;
             }
                                      
          }    
	 }
}
