/*
 * Builds a report filter for one transcriptionist: the user id as MT filter, the statuses Review
 * and Reviewing, and the name of each given account.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   public  class ReportQASubmissionsView : ReportView 
     {
        public ReportQASubmissionsView() : base() { }
         
       public ReportQASubmissionsView(int userId, KeyedList transcriptionistAccounts)
            : base()
          {             
             Filter.MTFilter.Add(userId.ToString(), userId.ToString());           
             // Two separate status entries are added, so both Review and Reviewing are in the
             // status filter.
             Filter.StatusFilter.Add(SuperReport.ReportStatusReview, SuperReport.ReportStatusReview);
             Filter.StatusFilter.Add(SuperReport.ReportStatusReviewing, SuperReport.ReportStatusReviewing);
             foreach(SuperTransAccount t  in transcriptionistAccounts)
             {
                 Filter.AccountFilter.Add(t.TransAccount.name, t.TransAccount.name);
             }
             if (Filter.AccountFilter.Count == 0)
             {
                 // With no accounts the flag turns false, while the MT and status entries added
                 // above remain.
                 Filter.ReviewerAccountFoundFlag = false;
             }
          }    
	 }
}
