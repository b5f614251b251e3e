/*
 * Builds a report filter for one QA reviewer: status Reviewing, the name of each given account,
 * and the user id as QA reviewer filter.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   public  class ReportReviewerInboxView : ReportView 
     {
        public ReportReviewerInboxView() : base() { }
         
        public ReportReviewerInboxView(int userId, KeyedList qaReviewerAccounts)
            : base()
          {            
             Filter.StatusFilter.Add(SuperReport.ReportStatusReviewing, SuperReport.ReportStatusReviewing);
             foreach(SuperTransAccount t  in qaReviewerAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             if (Filter.AccountFilter.Count == 0)
             {
                 // Set only when the account list yielded no names; otherwise the flag keeps the
                 // value ReportView gave it.
                 Filter.ReviewerAccountFoundFlag = false;
             }
             // The user id goes in as its decimal string for both key and value, so reviewer 7
             // adds "7".
             Filter.QAReviewerFilter.Add(userId.ToString(), userId.ToString());
          }    
	 }
}
