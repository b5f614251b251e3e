/*
 * Fetches the QA reviewers for transAccount and indexes each one in Result by its id. The raw
 * array is also kept in qAReviewers.
 */
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetAvailableQAReviewers : AsynchRequestHandler
    {
        /// <summary>
        /// Result is allocated when the object is built and is not cleared in DoCall, so a second
        /// DoCall adds to the same list.
        /// </summary>
        public KeyedList Result = new KeyedList();
        public QAReviewer[] qAReviewers;
        public TransAccount transAccount;

        public override void DoCall()
        {
            qAReviewers = transWrapper.GetQAReviewers(transAccount);
            foreach (QAReviewer qa in qAReviewers)
            {
                Result.Add(qa.id, qa);
            }
        }
    }
}
