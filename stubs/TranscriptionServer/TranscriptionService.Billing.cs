// Part of the stand-in for the transcription server: pay rates and intercept thresholds, which a manager keeps
// for the transcriptionists of the accounts it manages (transcriptionManagerUR) and the QA reviewers of the
// accounts whose QA it manages (QAManagementUR). A user's rates are its account's MTRate and QARate; a change
// sets the account's lastUpdateDate, the date the rates' from/to filter reads. Others' records answer 203.
using System.Collections.Generic;
using System.Linq;

namespace TranscriptionServer
{
    public partial class TranscriptionService
    {
        /// <summary>One entry per managed transcriptionist and account, with the transcriptionist's rate.</summary>
        IEnumerable<Transcriptionist> ManagedMTs()
        {
            HashSet<string> managed = new HashSet<string>(AccountsOf("transcriptionManagerUR"));
            return store.Users.SelectMany(u => u.Roles.Where(r => r.name == "transcriptionistUR")
                .SelectMany(r => Split(r.transAccounts)).Where(managed.Contains).Distinct().Select(a => {
                    Transcriptionist t = TranscriptionistOf(u.Account, a);
                    t.MTRate = u.Account.MTRate;
                    return t; }));
        }

        IEnumerable<User> ManagedQAReviewers()
        {
            HashSet<string> managed = new HashSet<string>(AccountsOf("QAManagementUR"));
            return store.Users.Where(u => u.Roles.Any(r => r.name == "QAReviewerUR" && Split(r.transAccounts).Any(managed.Contains)));
        }

        static QAReviewer QAReviewerOf(Account a)
        {
            return new QAReviewer { id = a.accountId.ToString(), firstName = a.firstName, lastName = a.lastName, middleName = a.middleName, QARate = a.QARate };
        }

        static bool AnyOr(string filter, string value)
        {
            return string.IsNullOrEmpty(filter) || filter == "N" || filter == value;
        }

        public Transcriptionist[] getManagedTranscriptionistsEx()
        {
            return ManagedMTs().ToArray();
        }

        public Transcriptionist[] getManagedTranscriptionistsPayRate()
        {
            return ManagedMTs().ToArray();
        }

        /// <summary>Filtered by transcriptionist id and account ("N" or none: any) and by the date of the rate (from/to, "N": open).</summary>
        public Transcriptionist[] getManagedTranscriptionistsPayRateEx(string String_1, string String_2, string String_3, string String_4)
        {
            return ManagedMTs().Where(t => AnyOr(String_1, t.id) && AnyOr(String_2, t.transAccount)
                && InRange(store.Users.First(u => u.Account.accountId.ToString() == t.id).Account.lastUpdateDate, String_3, String_4)).ToArray();
        }

        public QAReviewer[] getManagedQAReviewersPayRate()
        {
            return ManagedQAReviewers().Select(u => QAReviewerOf(u.Account)).ToArray();
        }

        public Transcriptionist UpdateManagedTranscriptionistsPayRate(Transcriptionist Transcriptionist_1)
        {
            Transcriptionist t = ManagedMTs().FirstOrDefault(m => m.id == Transcriptionist_1.id && m.transAccount == Transcriptionist_1.transAccount);
            if (t == null) throw new SoapFault(InvalidPermissions, "Transcriptionist " + Transcriptionist_1.id + " in " + Transcriptionist_1.transAccount + " is not managed by the user");
            Account a = store.Users.First(u => u.Account.accountId.ToString() == t.id).Account;
            a.MTRate = t.MTRate = Transcriptionist_1.MTRate;
            a.lastUpdateDate = Store.Now();
            return t;
        }

        public QAReviewer UpdateManagedQAReviewersPayRate(QAReviewer QAReviewer_1)
        {
            User u = ManagedQAReviewers().FirstOrDefault(m => m.Account.accountId.ToString() == QAReviewer_1.id);
            if (u == null) throw new SoapFault(InvalidPermissions, "QA reviewer " + QAReviewer_1.id + " is not managed by the user");
            u.Account.QARate = QAReviewer_1.QARate;
            u.Account.lastUpdateDate = Store.Now();
            return QAReviewerOf(u.Account);
        }

        // ---- Intercept thresholds ----

        public Intercept[] getInterceptThreshold()
        {
            return getInterceptThresholdEx(null, null);
        }

        /// <summary>The intercepts of the managed accounts, by transcriptionist id and account (none: any).</summary>
        public Intercept[] getInterceptThresholdEx(string String_1, string String_2)
        {
            HashSet<string> managed = new HashSet<string>(AccountsOf("transcriptionManagerUR"));
            return store.Intercepts.Where(i => managed.Contains(i.transAccount) && AnyOr(String_2, i.transAccount)
                && AnyOr(String_1, i.transcriptionist == null ? null : i.transcriptionist.id)).ToArray();
        }

        /// <summary>Sets the threshold of the intercept with the number sent.</summary>
        public Intercept UpdateInterceptThreshold(Intercept Intercept_1)
        {
            Intercept i = store.Intercepts.FirstOrDefault(x => x.interceptNo == Intercept_1.interceptNo);
            if (i == null) throw new SoapFault(IdDoesNotExist, "No intercept " + Intercept_1.interceptNo);
            if (!AccountsOf("transcriptionManagerUR").Contains(i.transAccount))
                throw new SoapFault(InvalidPermissions, "Intercept " + i.interceptNo + " is not in an account the user manages");
            i.interceptThreshold = Intercept_1.interceptThreshold;
            return i;
        }
    }
}
