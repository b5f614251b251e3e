// Part of the stand-in for the transcription server: the report operations (submission, the QA work flow,
// look-ups, notes, score cards and QA reviewers). A report is named by its global id, else by its id (in its
// trans account when one is given); one that names neither answers 202, an unknown one 200, one of a trans
// account the user holds no role in 203. A report not in the status an action needs answers 203 too, as do
// actions of a role (QA management, transcription manager) the user lacks in the report's account.
// Submitted documents are kept as sent (gzip); getReportFile hands back the document itself.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;

namespace TranscriptionServer
{
    public partial class TranscriptionService
    {
        /// <summary>Report statuses (005 SuperReport).</summary>
        static class ReportState
        {
            public const string Unsigned = "Unsigned", Incomplete = "Incomplete", Rejected = "Rejected",
                Review = "Review", Reviewing = "Reviewing", Reviewed = "Reviewed";
        }

        ReportEx FindReport(Report r)
        {
            if (r == null || (string.IsNullOrEmpty(r.globalTelsarixReportId) && string.IsNullOrEmpty(r.id)))
                throw new SoapFault(NotEnoughInformation, "The report names no id");
            ReportEx found = store.Reports.FirstOrDefault(s => string.IsNullOrEmpty(r.globalTelsarixReportId)
                ? s.id == r.id && (string.IsNullOrEmpty(r.transAccount) || s.transAccount == r.transAccount)
                : s.globalTelsarixReportId == r.globalTelsarixReportId);
            if (found == null) throw new SoapFault(IdDoesNotExist, "No report " + (r.globalTelsarixReportId ?? r.id));
            UsersTransAccount(found.transAccount);
            return found;
        }

        void NeedsRole(string role, ReportEx r)
        {
            if (!AccountsOf(role).Contains(r.transAccount))
                throw new SoapFault(InvalidPermissions, "No " + role + " in trans account " + r.transAccount);
        }

        /// <summary>The stored report, moved to status to from one of the statuses from (any when none is named).</summary>
        ReportEx Move(Report sent, string to, params string[] from)
        {
            ReportEx r = FindReport(sent);
            if (from.Length > 0 && !from.Contains(r.status))
                throw new SoapFault(InvalidPermissions, "Report " + r.id + " is " + r.status + ", not " + string.Join(" or ", from));
            r.status = to;
            r.lastModifiedDate = Store.Now();
            return r;
        }

        static string NextReportNumber(IEnumerable<string> taken)
        {
            int n;
            return (taken.Select(t => int.TryParse(t, out n) ? n : 0).DefaultIfEmpty(0).Max() + 1).ToString();
        }

        /// <summary>
        /// Takes in a submitted report: the stored one it names, or else a new report (new ids, its own trans thread,
        /// the sender as transcriptionist when it names none). Its document is kept, and its status set.
        /// </summary>
        ReportEx TakeIn(ReportEx sent, byte[] zipped, string status)
        {
            ReportEx r;
            if (string.IsNullOrEmpty(sent.id) && string.IsNullOrEmpty(sent.globalTelsarixReportId))
            {
                UsersTransAccount(sent.transAccount);
                r = sent;
                r.id = r.globalTelsarixReportId = NextReportNumber(store.Reports.Select(s => s.id));
                r.transId = r.globalTelsarixTransId = NextReportNumber(store.Reports.Select(s => s.transId));
                r.reportCreationDate = Store.Now();
                r.voiceId = r.voiceId ?? (r.voice == null ? null : r.voice.voiceId);
                if (r.transcriptionist == null || string.IsNullOrEmpty(r.transcriptionist.id))
                    r.transcriptionist = TranscriptionistOf(User.Account, r.transAccount);
                r.currentQAReviewer = r.currentQAReviewer ?? new QAReviewer();
                r.routingSlips = r.routingSlips ?? new RoutingSlip[0];
                r.additionalOrders = r.additionalOrders ?? new Order[0];
                r.reportNotes = r.reportNotes ?? new ReportNote[0];
                store.Reports = store.Reports.Concat(new[] { r }).ToArray();
            }
            else
            {
                r = FindReport(sent);
                r.origWordDocFileName = sent.origWordDocFileName;
                r.MTScoreCardNotes = sent.MTScoreCardNotes;
            }
            store.ReportFiles.RemoveAll(f => f.reportId == r.id && f.transAccount == r.transAccount);
            store.ReportFiles.Add(new StoredReportFile { reportId = r.id, transAccount = r.transAccount, File = zipped });
            r.status = status;
            r.lastModifiedDate = Store.Now();
            return r;
        }

        /// <summary>A user who reviews for the account; 200 when there is none such.</summary>
        QAReviewer Reviewer(int accountId, string transAccount)
        {
            QAReviewer found = ReviewersOf(new[] { transAccount }).FirstOrDefault(q => q.id == accountId.ToString());
            if (found == null) throw new SoapFault(IdDoesNotExist, "No QA reviewer " + accountId + " in " + transAccount);
            return found;
        }

        IEnumerable<QAReviewer> ReviewersOf(IEnumerable<string> transAccounts)
        {
            HashSet<string> accounts = new HashSet<string>(transAccounts);
            return store.Users.Where(u => u.Roles.Any(r => r.name == "QAReviewerUR" && Split(r.transAccounts).Any(accounts.Contains)))
                .Select(u => new QAReviewer { id = u.Account.accountId.ToString(), firstName = u.Account.firstName,
                    lastName = u.Account.lastName, middleName = u.Account.middleName, QARate = u.Account.QARate });
        }

        void KeepReason(ReportEx r, int qaType, string text)
        {
            if (!string.IsNullOrEmpty(text))
                store.QAReasons.Add(new QAReason { transId = r.globalTelsarixTransId, qaType = qaType, Text = text });
        }

        void KeepCard(ReportEx r, ScoreCard card)
        {
            card.transID = int.Parse(r.globalTelsarixTransId);
            card.reportID = int.Parse(r.globalTelsarixReportId);
            card.QASubmissionDate = Store.Now();
            store.ScoreCards.Add(card);
        }

        /// <summary>To a reviewer, or to the QA pool for reviewer 0; the transcriptionist's note is the request's reason.</summary>
        int ForReview(ReportEx sent, byte[] zipped, int qaUser, ScoreCard card)
        {
            QAReviewer reviewer = qaUser == 0 ? new QAReviewer() : Reviewer(qaUser, sent.transAccount);
            ReportEx r = TakeIn(sent, zipped, qaUser == 0 ? ReportState.Review : ReportState.Reviewing);
            r.currentQAReviewer = reviewer;
            if (r.QATypeIndicator == 0) r.QATypeIndicator = 1;
            KeepReason(r, 1, sent.MTScoreCardNotes);
            if (card != null) KeepCard(r, card);
            return int.Parse(r.id);
        }

        // ---- Submission ----

        public int submitReportCompleteEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2)
        {
            return int.Parse(TakeIn(ReportEx_1, arrayOfbyte_2, ReportState.Unsigned).id);
        }

        public int submitReportInCompleteEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2)
        {
            return int.Parse(TakeIn(ReportEx_1, arrayOfbyte_2, ReportState.Incomplete).id);
        }

        public int submitReportCompleteWithScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, ScoreCard ScoreCard_3)
        {
            ReportEx r = TakeIn(ReportEx_1, arrayOfbyte_2, ReportState.Unsigned);
            KeepCard(r, ScoreCard_3);
            return int.Parse(r.id);
        }

        public int submitReportInCompleteWithScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, ScoreCard ScoreCard_3)
        {
            ReportEx r = TakeIn(ReportEx_1, arrayOfbyte_2, ReportState.Incomplete);
            KeepCard(r, ScoreCard_3);
            return int.Parse(r.id);
        }

        public int submitReportForReviewEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, int int_3)
        {
            return ForReview(ReportEx_1, arrayOfbyte_2, int_3, null);
        }

        public int submitReportForReviewWithoutScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, int int_3)
        {
            return ForReview(ReportEx_1, arrayOfbyte_2, int_3, null);
        }

        public int submitReportForReviewWithScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, int int_3, ScoreCard ScoreCard_4)
        {
            return ForReview(ReportEx_1, arrayOfbyte_2, int_3, ScoreCard_4);
        }

        // ---- QA work flow ----

        /// <summary>The reviewer's edited document goes back to the transcriptionist.</summary>
        public int submitReportToTranscriptionist(ReportEx ReportEx_1, byte[] arrayOfbyte_2)
        {
            Move(ReportEx_1, ReportState.Reviewed, ReportState.Reviewing);
            return int.Parse(TakeIn(ReportEx_1, arrayOfbyte_2, ReportState.Reviewed).id);
        }

        /// <summary>Back, unedited, to the transcriptionist the report names.</summary>
        public int sendReportToTranscriptionist(ReportEx ReportEx_1)
        {
            ReportEx r = Move(ReportEx_1, ReportState.Reviewed, ReportState.Reviewing);
            if (ReportEx_1.transcriptionist != null && !string.IsNullOrEmpty(ReportEx_1.transcriptionist.id))
                r.transcriptionist = ReportEx_1.transcriptionist;
            return int.Parse(r.id);
        }

        public int selectReportForQa(ReportEx ReportEx_1, int int_2)
        {
            QAReviewer reviewer = Reviewer(int_2, FindReport(ReportEx_1).transAccount);
            ReportEx r = Move(ReportEx_1, ReportState.Reviewing, ReportState.Review);
            r.currentQAReviewer = reviewer;
            return int.Parse(r.id);
        }

        public int ReserveForQAUser(ReportEx ReportEx_1, int int_2)
        {
            NeedsRole("transcriptionManagerUR", FindReport(ReportEx_1));
            QAReviewer reviewer = Reviewer(int_2, FindReport(ReportEx_1).transAccount);
            ReportEx r = Move(ReportEx_1, ReportState.Reviewing, ReportState.Review, ReportState.Reviewing);
            r.currentQAReviewer = reviewer;
            return int.Parse(r.id);
        }

        public int ReturnToQAPool(ReportEx ReportEx_1)
        {
            ReportEx r = Move(ReportEx_1, ReportState.Review, ReportState.Reviewing);
            r.currentQAReviewer = new QAReviewer();
            return int.Parse(r.id);
        }

        public int completeReportEx(ReportEx ReportEx_1)
        {
            return int.Parse(Move(ReportEx_1, ReportState.Unsigned, ReportState.Reviewing).id);
        }

        public int IncompleteReportEx(ReportEx ReportEx_1)
        {
            return int.Parse(Move(ReportEx_1, ReportState.Incomplete, ReportState.Reviewing).id);
        }

        /// <summary>QA management rejects a finished report; the reason is the one a reject review (QA type 3) reads.</summary>
        public void RejectReportEx(Report Report_1, string String_2)
        {
            NeedsRole("QAManagementUR", FindReport(Report_1));
            KeepReason(Move(Report_1, ReportState.Rejected, ReportState.Unsigned, ReportState.Incomplete), 3, String_2);
        }

        /// <summary>QA management sends a rejected report to a reviewer, for a reject review (QA type 3).</summary>
        public int SendReportForReview(ReportEx ReportEx_1, int int_2)
        {
            NeedsRole("QAManagementUR", FindReport(ReportEx_1));
            QAReviewer reviewer = Reviewer(int_2, FindReport(ReportEx_1).transAccount);
            ReportEx r = Move(ReportEx_1, ReportState.Reviewing, ReportState.Rejected);
            r.currentQAReviewer = reviewer;
            r.QATypeIndicator = 3;
            r.MTScoreCardNotes = ReportEx_1.MTScoreCardNotes;
            return int.Parse(r.id);
        }

        // ---- Look-ups ----

        /// <summary>Reports of the accounts named (else all the user's), by status ("on" flags; none: any), ids, tag, voice and patients.</summary>
        public ReportEx[] tt2SearchReportsEx(ReportSearchCriteria ReportSearchCriteria_1)
        {
            ReportSearchCriteria c = ReportSearchCriteria_1;
            HashSet<string> accounts = new HashSet<string>(c.searchAccounts == null || c.searchAccounts.Length == 0
                ? AccountsOf() : c.searchAccounts.Select(a => UsersTransAccount(a).name));
            Dictionary<string, string> flags = new Dictionary<string, string> {
                { ReportState.Unsigned, c.unsignedSearchStatus }, { "Signed", c.signedSearchStatus }, { ReportState.Incomplete, c.incompleteSearchStatus },
                { ReportState.Rejected, c.rejectedSearchStatus }, { ReportState.Review, c.reviewSearchStatus }, { ReportState.Reviewing, c.reviewingSearchStatus },
                { ReportState.Reviewed, c.reviewedSearchStatus } };
            HashSet<string> statuses = new HashSet<string>(flags.Where(f => f.Value == "on").Select(f => f.Key));
            string[] mrns = (c.searchPatients ?? new Patient[0]).Select(p => p.mrn).ToArray();
            Func<string, string, bool> any = (wanted, value) => string.IsNullOrEmpty(wanted) || wanted == value;
            return store.Reports.Where(r => accounts.Contains(r.transAccount) && (statuses.Count == 0 || statuses.Contains(r.status))
                && any(c.reportId, r.id) && any(c.globalReportId, r.globalTelsarixReportId) && any(c.transId, r.transId) && any(c.tag, r.tag)
                && (c.searchVoice == null || any(c.searchVoice.voiceId, r.voiceId))
                && (mrns.Length == 0 || (r.patient != null && mrns.Contains(r.patient.mrn))))
                .Take(c.maxRecords > 0 ? c.maxRecords : int.MaxValue).ToArray();
        }

        public ReportEx[] getReportsExByVoiceIdWithAllStatus(string String_1)
        {
            HashSet<string> accounts = new HashSet<string>(AccountsOf());
            return store.Reports.Where(r => accounts.Contains(r.transAccount)
                && r.voiceId == String_1).ToArray();
        }

        public ReportEx getReportInformationEx(ReportEx ReportEx_1)
        {
            return FindReport(ReportEx_1);
        }

        /// <summary>The document last submitted for the report (the stand-in keeps one format only).</summary>
        public byte[] getReportFile(int int_1, string String_2, int int_3)
        {
            ReportEx r = FindReport(new Report { id = int_1.ToString(), transAccount = String_2 });
            StoredReportFile kept = store.ReportFiles.FirstOrDefault(f => f.reportId == r.id && f.transAccount == r.transAccount);
            if (kept == null) throw new SoapFault(IdDoesNotExist, "No document for report " + r.id);
            using (MemoryStream document = new MemoryStream())
            {
                using (GZipStream unzip = new GZipStream(new MemoryStream(kept.File), CompressionMode.Decompress))
                    unzip.CopyTo(document);
                return document.ToArray();
            }
        }

        public RoutingSlip[] getRoutingSlips(Report Report_1)
        {
            return FindReport(Report_1).routingSlips;
        }

        public ReportNote insertReportNoteEx(Report Report_1, ReportNote ReportNote_2, int int_3)
        {
            ReportEx r = FindReport(Report_1);
            ReportNote_2.id = NextReportNumber(r.reportNotes.Select(n => n.id));
            ReportNote_2.creationDate = r.lastNoteDate = r.lastModifiedDate = Store.Now();
            ReportNote_2.principal = User.Account.username;
            r.reportNotes = r.reportNotes.Concat(new[] { ReportNote_2 }).ToArray();
            return ReportNote_2;
        }

        /// <summary>Deletes the report's trans thread: its reports and their documents.</summary>
        public void purgeTransThread(Report Report_1)
        {
            ReportEx r = FindReport(Report_1);
            Func<ReportEx, bool> inThread = s => s.transAccount == r.transAccount && s.transId == r.transId;
            store.ReportFiles.RemoveAll(f => store.Reports.Any(s => inThread(s) && s.id == f.reportId && s.transAccount == f.transAccount));
            store.Reports = store.Reports.Where(s => !inThread(s)).ToArray();
        }

        /// <summary>The reason the trans thread went to QA with that type, "" when none was given.</summary>
        public string getQAReason(int int_1, int int_2)
        {
            ReportEx r = ReportOfThread(int_1);
            QAReason reason = store.QAReasons.LastOrDefault(q => q.transId == r.globalTelsarixTransId && q.qaType == int_2);
            return reason == null ? "" : reason.Text;
        }

        /// <summary>The user's reports last changed between the dates, counted per trans account, one "account: count" a line.</summary>
        public string getMyProductivity(ProductivitySearchCriteria ProductivitySearchCriteria_1)
        {
            ProductivitySearchCriteria c = ProductivitySearchCriteria_1;
            HashSet<string> accounts = new HashSet<string>(c.transAccounts == null || c.transAccounts.Length == 0
                ? AccountsOf() : c.transAccounts.Select(t => UsersTransAccount(t.name).name));
            Func<string, string, int, bool> on = (date, bound, side) => string.IsNullOrEmpty(bound)
                || Store.ParseDate(date).CompareTo(Store.ParseDate(bound)) != side;
            return string.Concat(store.Reports.Where(r => accounts.Contains(r.transAccount) && r.transcriptionist != null
                    && r.transcriptionist.id == UserId && !string.IsNullOrEmpty(r.lastModifiedDate)
                    && on(r.lastModifiedDate, c.beginSearchDate, -1) && on(r.lastModifiedDate, c.endSearchDate, 1))
                .GroupBy(r => r.transAccount).OrderBy(g => g.Key).Select(g => g.Key + ": " + g.Count() + "\r\n"));
        }

        public QAReviewer[] getQAReviewers(TransAccount TransAccount_1)
        {
            return ReviewersOf(new[] { UsersTransAccount(TransAccount_1.name).name }).ToArray();
        }

        public QAReviewer[] getManagedQAReviewers()
        {
            return ReviewersOf(AccountsOf("QAManagementUR")).ToArray();
        }

        // ---- Score cards ----

        ReportEx ReportOfThread(int transId)
        {
            ReportEx r = store.Reports.FirstOrDefault(s => s.globalTelsarixTransId == transId.ToString());
            if (r == null) throw new SoapFault(IdDoesNotExist, "No trans thread " + transId);
            UsersTransAccount(r.transAccount);
            return r;
        }

        /// <summary>The last card kept for the thread with that QA type (any for 0), else a new one for the report.</summary>
        ScoreCard CardOf(int transId, int qaType)
        {
            ReportEx r = ReportOfThread(transId);
            ScoreCard kept = store.ScoreCards.LastOrDefault(c => c.transID == transId && (qaType == 0 || c.QAType == qaType));
            if (kept != null) return kept;
            QAReason reason = store.QAReasons.LastOrDefault(q => q.transId == r.globalTelsarixTransId && q.qaType == 1);
            return new ScoreCard { transID = transId, reportID = int.Parse(r.globalTelsarixReportId),
                QAType = qaType == 0 ? r.QATypeIndicator : qaType, originalMT = r.releaseMT, QACurrentRequestDate = r.lastModifiedDate,
                transcriptionist = r.transcriptionist == null ? null : r.transcriptionist.id, QANote = "",
                MTScoreCardNote = reason == null ? null : reason.Text, scoreCardDetail = new ScoreCardDetail[0], voiceNote = new VoiceNote[0] };
        }

        public ScoreCard getCurrentReportScorecard(int int_1) { return CardOf(int_1, 0); }
        public ScoreCard getReportRequestScorecard(int int_1) { return CardOf(int_1, 1); }
        public ScoreCard getReportInterceptScorecard(int int_1) { return CardOf(int_1, 2); }
        public ScoreCard getReportRejectScorecard(int int_1) { return CardOf(int_1, 3); }
    }
}
