// Part of the stand-in for the transcription server: the operations of a node, each one a method with the
// name and parameters of the operation in 005's proxy (TranscriptionEndpoint), working on the Store.
// One instance serves one request; User is the user of the request's session (null without one).
// An operation that changes a voice or a report sets its lastModifiedDate to Store.Now(), so the next download brings it.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Threading;

namespace TranscriptionServer
{
    public partial class TranscriptionService
    {
        // Fault codes the client's ExceptionUtil translates.
        public const int IdDoesNotExist = 200, InvalidPermissions = 203, Unauthenticated = 301;

        /// <summary>Operations that answer without a session.</summary>
        public static readonly string[] OpenOperations = { "isNodeOnline", "authenticate", "authenticateEx", "wait", "changePassword" };

        readonly Server server;
        readonly Store store;
        public User User;
        /// <summary>The request's session id; a new one when the request signed in.</summary>
        public string SessionId;
        public bool NewSession;

        public TranscriptionService(Server server, string sessionId)
        {
            this.server = server;
            this.store = server.Store;
            this.SessionId = sessionId;
            if (sessionId != null) server.Sessions.TryGetValue(sessionId, out User);
        }

        static T Copy<T>(T o)
        {
            return (T)typeof(object).GetMethod("MemberwiseClone", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(o, null);
        }

        // ---- Node and session ----

        public bool isNodeOnline(bool boolean_1)
        {
            if (boolean_1 && User == null)
                throw new SoapFault(Unauthenticated, "No authenticated session");
            return true;
        }

        public void wait(int int_1)
        {
            // Waits without holding the store, so other requests go on meanwhile.
            Monitor.Wait(store, int_1);
        }

        /// <summary>Checks user and password; on success the request gets a new session for the user, on failure it loses its own.</summary>
        User SignIn(string username, string password)
        {
            User u = store.FindUser(username);
            if (u == null || !u.Account.active || u.Account.password != password)
            {
                if (SessionId != null) server.Sessions.Remove(SessionId);
                User = null;
                return null;
            }
            if (SessionId != null) server.Sessions.Remove(SessionId);
            SessionId = Guid.NewGuid().ToString("N").ToUpperInvariant();
            NewSession = true;
            server.Sessions[SessionId] = User = u;
            return u;
        }

        public bool authenticate(string String_1, string String_2, string String_3)
        {
            return SignIn(String_1, String_2) != null;
        }

        /// <summary>The account id when signed in, -101 when signed in but the password must be changed, 0 when refused.</summary>
        public int authenticateEx(string String_1, string String_2, string String_3)
        {
            User u = SignIn(String_1, String_2);
            if (u == null) return 0;
            return u.Account.changePasswordNextLogon ? -101 : u.Account.accountId;
        }

        public bool changePassword(string String_1, string String_2, string String_3)
        {
            User u = store.FindUser(String_1);
            if (u == null || u.Account.password != String_2 || string.IsNullOrEmpty(String_3)) return false;
            SetPassword(u, String_3);
            return true;
        }

        public bool changePasswordEx(Account Account_1, string String_2)
        {
            User u = store.FindUser(Account_1.username);
            if (u == null) throw new SoapFault(IdDoesNotExist, "No account " + Account_1.username);
            if (u != User) throw new SoapFault(InvalidPermissions, "Only the signed-in user's password can be changed");
            if (string.IsNullOrEmpty(String_2)) return false;
            SetPassword(u, String_2);
            return true;
        }

        static void SetPassword(User u, string password)
        {
            u.Account.password = password;
            u.Account.changePasswordNextLogon = false;
            u.Account.setPasswordDate = Store.Now();
        }

        // ---- Account and relationships ----

        public int getUserId()
        {
            return User.Account.accountId;
        }

        public Account getUserAccount()
        {
            Account a = Copy(User.Account);
            a.password = null;
            return a;
        }

        public UserRelationships getUserRelationshipsEx()
        {
            UserRelationships ur = new UserRelationships { interceptionDetails = new Intercept[0] };
            foreach (FieldInfo f in typeof(UserRelationships).GetFields().Where(f => f.FieldType == typeof(UserRelationship)))
                f.SetValue(ur, Relationship(User.Roles.Where(r => r.name == f.Name)));
            ur.allRolesUR = Relationship(User.Roles);
            return ur;
        }

        public UserRelationships refreshUserRelationshipsEx()
        {
            return getUserRelationshipsEx();
        }

        static IEnumerable<string> Split(string list)
        {
            return (list ?? "").Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries);
        }

        UserRelationship Relationship(IEnumerable<Role> roles)
        {
            TransAccount[] accounts = roles.SelectMany(r => Split(r.transAccounts)).Distinct()
                .Select(store.FindTransAccount).Where(t => t != null).ToArray();
            return new UserRelationship {
                transAccounts = accounts,
                organizations = accounts.Select(t => t.owningOrganization).Where(o => o != null)
                    .GroupBy(o => o.id).Select(g => g.First()).ToArray(),
                voiceWorktypes = roles.SelectMany(r => Split(r.worktypes)).Distinct()
                    .Select(store.FindWorktype).Where(w => w != null).ToArray() };
        }

        IEnumerable<string> AccountsOf(params string[] roles)
        {
            return User.Roles.Where(r => roles.Length == 0 || roles.Contains(r.name)).SelectMany(r => Split(r.transAccounts));
        }

        IEnumerable<string> WorktypesOf(params string[] roles)
        {
            return User.Roles.Where(r => roles.Contains(r.name)).SelectMany(r => Split(r.worktypes));
        }

        /// <summary>A trans account the user holds a role in; 200 when it does not exist, 203 when it is not the user's.</summary>
        TransAccount UsersTransAccount(string name)
        {
            TransAccount t = store.FindTransAccount(name);
            if (t == null) throw new SoapFault(IdDoesNotExist, "No trans account " + name);
            if (!AccountsOf().Contains(name)) throw new SoapFault(InvalidPermissions, "No role in trans account " + name);
            return t;
        }

        public TransAccountSetting[] getTransAccountSettings(string String_1)
        {
            return UsersTransAccount(String_1).transAccountSettings;
        }

        /// <summary>The user's trans accounts whose setting Automate is true.</summary>
        public string[] getAutomateTransAccounts()
        {
            return AccountsOf().Distinct().Select(store.FindTransAccount).Where(t => t != null
                && t.transAccountSettings.Any(s => s.name == "Automate" && s.settingValue == "true")).Select(t => t.name).ToArray();
        }

        public PreferredRule[] getUserPreferredRules()
        {
            return User.PreferredRules;
        }

        public Announcement[] getAnnouncements()
        {
            return store.Announcements.Where(a => a.enabled).ToArray();
        }

        // ---- Voices ----

        /// <summary>The worktypes whose voices a download brings: those of the transcriptionist, manager and QA roles.</summary>
        HashSet<string> VoiceWorktypes()
        {
            return new HashSet<string>(WorktypesOf("transcriptionistUR", "transcriptionManagerUR", "QAReviewerUR"));
        }

        /// <summary>Whether a date is set and not before since (any set date when since is empty).</summary>
        static bool Since(string date, string since)
        {
            return !string.IsNullOrEmpty(date) && (string.IsNullOrEmpty(since) || Store.ParseDate(date) >= Store.ParseDate(since));
        }

        /// <summary>Without a date, the voices not completed; with one, every voice changed since then (completed ones too, so the client drops them).</summary>
        public Voice[] getVoices(string String_1)
        {
            HashSet<string> worktypes = VoiceWorktypes();
            return store.Voices.Select(v => v.Voice).Where(v => worktypes.Contains(v.worktype.id) && !Revoked(v)
                && (string.IsNullOrEmpty(String_1) ? v.status != 4 : Since(v.lastModifiedDate, String_1))).ToArray();
        }

        public int getVoicesCount(string String_1)
        {
            return getVoices(String_1).Length;
        }

        public Voice[] getVoicesSinceLastRevokedDate(string String_1)
        {
            HashSet<string> worktypes = VoiceWorktypes();
            return store.Voices.Select(v => v.Voice).Where(v => worktypes.Contains(v.worktype.id)
                && Since(v.lastRevokedDate, String_1)).ToArray();
        }

        public Voice[] getVoicesForVoiceWorktypes(VoiceWorktype[] arrayOfVoiceWorktype_1)
        {
            HashSet<string> worktypes = VoiceWorktypes();
            worktypes.IntersectWith(arrayOfVoiceWorktype_1.Select(w => w.id));
            return store.Voices.Select(v => v.Voice).Where(v => worktypes.Contains(v.worktype.id) && v.status != 4 && !Revoked(v)).ToArray();
        }

        public int getVoicesForVoiceWorktypesCount(VoiceWorktype[] arrayOfVoiceWorktype_1)
        {
            return getVoicesForVoiceWorktypes(arrayOfVoiceWorktype_1).Length;
        }

        public VoiceFile getVoiceFile(Voice Voice_1)
        {
            StoredVoice v = store.FindVoice(Voice_1.voiceId);
            if (v == null || v.File == null) throw new SoapFault(IdDoesNotExist, "No voice file for voice " + Voice_1.voiceId);
            if (!VoiceWorktypes().Contains(v.Voice.worktype.id)) throw new SoapFault(InvalidPermissions, "Voice " + Voice_1.voiceId + " is not in the user's worktypes");
            return v.File;
        }

        /// <summary>The managed worktypes, each with the number of its completed voices.</summary>
        public VoiceWorktype[] getManagedVoiceWorktypesDelayedStats()
        {
            return WorktypesOf("transcriptionManagerUR").Distinct().Select(store.FindWorktype).Where(w => w != null).Select(w => {
                VoiceWorktype c = Copy(w);
                c.totalCompleted = store.Voices.Count(v => v.Voice.worktype.id == w.id && v.Voice.status == 4);
                return c; }).ToArray();
        }

        // ---- Reports ----

        string UserId { get { return User.Account.accountId.ToString(); } }

        public Report[] getRejectedReportsEx()
        {
            HashSet<string> managed = new HashSet<string>(AccountsOf("transcriptionManagerUR"));
            return store.Reports.Where(r => r.status == "Rejected"
                && ((r.transcriptionist != null && r.transcriptionist.id == UserId) || managed.Contains(r.transAccount))).ToArray();
        }

        public int getRejectedReportsExCount()
        {
            return getRejectedReportsEx().Length;
        }

        /// <summary>Reports for review in the user's QA accounts, unassigned or assigned to the user.</summary>
        public ReportEx[] getQAReports()
        {
            HashSet<string> accounts = new HashSet<string>(AccountsOf("QAReviewerUR"));
            return store.Reports.Where(r => (r.status == "Review" || r.status == "Reviewing") && accounts.Contains(r.transAccount)
                && (r.currentQAReviewer == null || string.IsNullOrEmpty(r.currentQAReviewer.id) || r.currentQAReviewer.id == UserId)).ToArray();
        }

        public int getQAReportsCount()
        {
            return getQAReports().Length;
        }

        public ReportEx[] getQAManagementReports()
        {
            HashSet<string> accounts = new HashSet<string>(AccountsOf("QAManagementUR"));
            return store.Reports.Where(r => (r.status == "Review" || r.status == "Reviewing" || r.status == "Reviewed")
                && accounts.Contains(r.transAccount)).ToArray();
        }

        public int getQAManagementReportsCount()
        {
            return getQAManagementReports().Length;
        }

        // ---- Templates ----

        /// <summary>A template of the account, with the MD5 of its bytes, and the bytes when asked for.</summary>
        static Template Describe(StoredTemplate t, bool withBytes)
        {
            return new Template { filename = t.Template.filename, bytes = withBytes ? t.Template.bytes : null,
                hashCode = BitConverter.ToString(MD5.Create().ComputeHash(t.Template.bytes)).Replace("-", "") };
        }

        public Template[] getTemplates(string String_1, bool boolean_2)
        {
            UsersTransAccount(String_1);
            return store.Templates.Where(t => t.transAccount == String_1).Select(t => Describe(t, boolean_2)).ToArray();
        }

        public Template getTemplate(string String_1, string String_2, bool boolean_3)
        {
            UsersTransAccount(String_1);
            StoredTemplate found = store.Templates.FirstOrDefault(t => t.transAccount == String_1 && t.Template.filename == String_2);
            if (found == null) throw new SoapFault(IdDoesNotExist, "No template " + String_2 + " in " + String_1);
            return Describe(found, boolean_3);
        }
    }
}
