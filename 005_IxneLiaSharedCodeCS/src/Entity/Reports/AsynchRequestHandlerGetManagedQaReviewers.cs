/*
 * Fetches the reviewers from GetManagedQAReviewers and indexes each one in Result by id. Result is
 * allocated at construction and never cleared, so repeated calls add to the same list.
 */
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetManagedQaReviewers : AsynchRequestHandler
    {
        public KeyedList Result = new KeyedList();
        public QAReviewer[] qAReviewers;

        public override void DoCall()
        {
            qAReviewers = transWrapper.GetManagedQAReviewers();
            foreach (QAReviewer qa in qAReviewers)
            {
                Result.Add(qa.id, qa);
            }
        }
    }
}
