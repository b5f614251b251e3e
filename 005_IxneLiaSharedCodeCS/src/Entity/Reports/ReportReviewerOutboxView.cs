/*
 * Builds a report filter for one QA reviewer's reviewed reports: status Reviewed, the name of each
 * given account, and the user id as QA reviewer filter.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   public  class ReportReviewerOutboxView : ReportView 
     {
        public ReportReviewerOutboxView() : base() { }
         
        public ReportReviewerOutboxView(int userId, KeyedList qaReviewerAccounts)
            : base()
          {
             Filter.StatusFilter.Add(SuperReport.ReportStatusReviewed, SuperReport.ReportStatusReviewed);          
             foreach(SuperTransAccount t  in qaReviewerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             if (Filter.AccountFilter.Count == 0)
             {
                 // Set only when no account name was added; otherwise the flag keeps the value
                 // ReportView gave it.
                 Filter.ReviewerAccountFoundFlag = false;
             }
             // The id is added as its decimal string, as both key and value.
             Filter.QAReviewerFilter.Add(userId.ToString(), userId.ToString());
          }    
	 }
}
