/*
 * Builds a report filter for one user's reviewed work: status Reviewed, the name of each given
 * account, and the user id as MT filter. An empty account list sets ReviewerAccountFoundFlag to
 * false.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   public  class ReportMyReviewedReportsView : ReportView 
     {
        public ReportMyReviewedReportsView() : base() { }
         
       public ReportMyReviewedReportsView(int userId, KeyedList transcriptionistAccounts)
            : base()
          {
             Filter.StatusFilter.Add(SuperReport.ReportStatusReviewed, SuperReport.ReportStatusReviewed);
             foreach(SuperTransAccount t  in transcriptionistAccounts)
             {
                 // Each account name is used as both key and value.
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             if (Filter.AccountFilter.Count == 0)
             {
                 Filter.ReviewerAccountFoundFlag = false;
             }
             // The id is stored as its decimal string as both key and value, so user 42 adds "42".
             Filter.MTFilter.Add(userId.ToString(), userId.ToString());
          }    
	 }
}
