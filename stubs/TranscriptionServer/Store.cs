// Part of the stand-in for the transcription server: its data, loaded from a data file (data.xml) and
// kept in memory; the operations change it there, so the next download shows the change.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;

namespace TranscriptionServer
{
    /// <summary>A user: the account (username and password included) and the roles it holds.</summary>
    public class User
    {
        public Account Account;
        [XmlElement("Role")] public Role[] Roles;
        public PreferredRule[] PreferredRules;
    }

    /// <summary>One role (named as the UserRelationships field, e.g. transcriptionistUR) over trans accounts and voice worktypes.</summary>
    public class Role
    {
        [XmlAttribute] public string name;
        [XmlAttribute] public string transAccounts = "";
        [XmlAttribute] public string worktypes = "";
    }

    public class StoredVoice
    {
        public Voice Voice;
        public VoiceFile File;
    }

    public class StoredTemplate
    {
        [XmlAttribute] public string transAccount;
        public Template Template;
    }

    /// <summary>The routing slips of one order (named in the data file by its id).</summary>
    public class OrderRoutingSlip
    {
        public Order Order;
        [XmlElement("RoutingSlip")] public RoutingSlip[] RoutingSlips;
    }

    /// <summary>A report's document as submitted (gzip, as 005's ZipUtil.compress sends it).</summary>
    public class StoredReportFile
    {
        [XmlAttribute] public string transAccount;
        [XmlAttribute] public string reportId;
        public byte[] File;
    }

    /// <summary>The reason a report went to QA: the transcriptionist's request (QA type 1) or QA management's rejection (3).</summary>
    public class QAReason
    {
        [XmlAttribute] public string transId;
        [XmlAttribute] public int qaType;
        public string Text;
    }

    /// <summary>The versions the update server holds for one application.</summary>
    public class UpdateFile
    {
        [XmlAttribute] public string app;
        [XmlElement("Version")] public string[] Versions;
    }

    [XmlRoot("TranscriptionServerData")]
    public class Store
    {
        public User[] Users;
        public TransAccount[] TransAccounts;
        public VoiceWorktype[] VoiceWorktypes;
        public Physician[] Physicians;
        public Patient[] Patients;
        public Order[] Orders;
        public StoredVoice[] Voices;
        public ReportEx[] Reports;
        public StoredTemplate[] Templates;
        public Announcement[] Announcements;
        public UpdateFile[] Updates;
        public ReportWorktype[] ReportWorktypes;
        public OrderRoutingSlip[] OrderRoutingSlips;
        public Intercept[] Intercepts;
        public List<StoredReportFile> ReportFiles = new List<StoredReportFile>();
        public List<ScoreCard> ScoreCards = new List<ScoreCard>();
        public List<QAReason> QAReasons = new List<QAReason>();

        /// <summary>Dates as the client writes them (DateUtil.MakeOracleDateString).</summary>
        public const string DateFormat = "MM/dd/yyyy HH:mm:ss";

        public static string Now() { return DateTime.Now.ToString(DateFormat, CultureInfo.InvariantCulture); }

        public static DateTime ParseDate(string s)
        {
            return DateTime.Parse(s, CultureInfo.InvariantCulture);
        }

        public static Store Load(string path)
        {
            Store store;
            using (FileStream f = File.OpenRead(path))
                store = (Store)new XmlSerializer(typeof(Store)).Deserialize(f);
            store.Link();
            return store;
        }

        Dictionary<Type, Dictionary<string, object>> index;

        /// <summary>
        /// The data file names a physician, worktype, patient, order or voice inside another record by its key only
        /// (id, mrn, voiceId); this puts the stored record in its place, and gives empty arrays for absent ones.
        /// </summary>
        void Link()
        {
            foreach (FieldInfo f in GetType().GetFields())
                if (f.FieldType.IsArray && f.GetValue(this) == null)
                    f.SetValue(this, Array.CreateInstance(f.FieldType.GetElementType(), 0));
            index = new Dictionary<Type, Dictionary<string, object>>();
            Index(typeof(Physician), Physicians, p => p.id);
            Index(typeof(VoiceWorktype), VoiceWorktypes, w => w.id);
            Index(typeof(Patient), Patients, p => p.mrn);
            Index(typeof(Order), Orders, o => o.id);
            Index(typeof(Voice), Voices.Select(v => v.Voice), v => v.voiceId);
            HashSet<object> seen = new HashSet<object>();
            foreach (FieldInfo f in GetType().GetFields())
                foreach (object o in (IEnumerable)f.GetValue(this))
                    Visit(o, seen);
        }

        void Index<T>(Type t, IEnumerable<T> items, Func<T, string> key)
        {
            // An order id may repeat (the server's own key is its global id): the first such order is the one named.
            index[t] = items.GroupBy(key).ToDictionary(g => g.Key, g => (object)g.First());
        }

        void Visit(object o, HashSet<object> seen)
        {
            if (o == null || o is string || o.GetType().IsPrimitive || !seen.Add(o)) return;
            foreach (FieldInfo f in o.GetType().GetFields())
            {
                object v = f.GetValue(o);
                if (f.FieldType.IsArray)
                {
                    if (v == null) f.SetValue(o, Array.CreateInstance(f.FieldType.GetElementType(), 0));
                    else foreach (object e in (Array)v) Visit(e, seen);
                    continue;
                }
                Dictionary<string, object> byKey;
                object stored;
                if (v != null && index.TryGetValue(f.FieldType, out byKey) && !byKey.ContainsValue(v)
                    && byKey.TryGetValue(KeyOf(v), out stored))
                    f.SetValue(o, v = stored);
                Visit(v, seen);
            }
        }

        static string KeyOf(object o)
        {
            if (o is Physician) return ((Physician)o).id ?? "";
            if (o is VoiceWorktype) return ((VoiceWorktype)o).id ?? "";
            if (o is Patient) return ((Patient)o).mrn ?? "";
            if (o is Order) return ((Order)o).id ?? "";
            return ((Voice)o).voiceId ?? "";
        }

        public User FindUser(string username)
        {
            return Users.FirstOrDefault(u => string.Equals(u.Account.username, username, StringComparison.OrdinalIgnoreCase));
        }

        public TransAccount FindTransAccount(string name)
        {
            return TransAccounts.FirstOrDefault(t => t.name == name);
        }

        public VoiceWorktype FindWorktype(string id)
        {
            return VoiceWorktypes.FirstOrDefault(w => w.id == id);
        }

        public StoredVoice FindVoice(string voiceId)
        {
            return Voices.FirstOrDefault(v => v.Voice.voiceId == voiceId);
        }
    }
}
