// Part of the stand-in for the transcription server: the voice operations (pool actions, lookups, notes and
// history, transcriptionists). Who may move a voice where follows the client's own rules
// (005 SuperVoice.voiceTransitionAllowed); a voice the user may not take is answered per voice with a
// VoiceRequestStatus whose status is its FAILURE value, as 005 reads it. A voice returned to Telsarix leaves
// the pool: it gets a lastRevokedDate, downloads leave it out and the next one brings it as revoked.
using System;
using System.Collections.Generic;
using System.Linq;

namespace TranscriptionServer
{
    public partial class TranscriptionService
    {
        /// <summary>Voice statuses (005 SuperVoice.Statuses) and the values of a request status.</summary>
        static class VoiceState
        {
            public const int Available = 1, Reserved = 2, QA = 3, Completed = 4, InProgress = 5, Suspended = 6;
            public const int Success = 0, Warning = 1, Failure = 2;
        }

        static VoiceRequestStatus VoiceStatus(int status, Voice voice, string description)
        {
            return new VoiceRequestStatus { status = status, voice = voice, description = description,
                SUCCESS = VoiceState.Success, WARNING = VoiceState.Warning, FAILURE = VoiceState.Failure };
        }

        static bool Revoked(Voice v) { return !string.IsNullOrEmpty(v.lastRevokedDate); }

        bool ManagesVoice(Voice v) { return AccountsOf("transcriptionManagerUR").Contains(v.transAccount); }
        bool ReviewsVoice(Voice v) { return AccountsOf("QAReviewerUR").Contains(v.transAccount); }
        bool TranscribesVoice(Voice v) { return WorktypesOf("transcriptionistUR").Contains(v.worktype.id); }
        bool HoldsVoice(Voice v) { return v.transcriptionist != null && v.transcriptionist.id == UserId; }

        /// <summary>Whether the user sees the voice at all: by a worktype of a downloading role or a role in its account.</summary>
        bool Reaches(Voice v) { return VoiceWorktypes().Contains(v.worktype.id) || AccountsOf().Contains(v.transAccount); }

        /// <summary>The stored voice the user reaches; 200 when there is none, 203 when it is not the user's to see.</summary>
        Voice ReachableVoice(string voiceId)
        {
            StoredVoice found = store.FindVoice(voiceId);
            if (found == null || Revoked(found.Voice)) throw new SoapFault(IdDoesNotExist, "No voice " + voiceId);
            if (!Reaches(found.Voice)) throw new SoapFault(InvalidPermissions, "Voice " + voiceId + " is not the user's");
            return found.Voice;
        }

        Transcriptionist TranscriptionistOf(Account a, string transAccount)
        {
            return new Transcriptionist { id = a.accountId.ToString(), firstName = a.firstName, lastName = a.lastName,
                middleName = a.middleName, transAccount = transAccount };
        }

        /// <summary>Records the change: history entry, lastModifiedDate, so the next download brings the voice.</summary>
        void Changed(Voice v, string action)
        {
            v.lastModifiedDate = Store.Now();
            v.voiceHistory = (v.voiceHistory ?? new VoiceHistoryEntry[0]).Concat(new[] { new VoiceHistoryEntry {
                id = (v.voiceHistory ?? new VoiceHistoryEntry[0]).Length + 1, action = action,
                creationDate = v.lastModifiedDate, principal = User.Account.username } }).ToArray();
        }

        void Assign(Voice v, int status, Account to)
        {
            v.status = status;
            v.transcriptionist = to == null ? new Transcriptionist() : TranscriptionistOf(to, v.transAccount);
        }

        /// <summary>
        /// Applies change to each voice the rule allows; a voice it refuses is answered with FAILURE and,
        /// when the user sees it, its current state, so the client's views catch up.
        /// </summary>
        VoiceRequestStatus[] EachVoice(Voice[] voices, Func<Voice, bool> allowed, string refusal, Action<Voice> change)
        {
            List<VoiceRequestStatus> result = new List<VoiceRequestStatus>();
            foreach (Voice asked in voices ?? new Voice[0])
            {
                StoredVoice found = asked == null ? null : store.FindVoice(asked.voiceId);
                if (found == null || Revoked(found.Voice))
                    result.Add(VoiceStatus(VoiceState.Failure, null, "No voice " + (asked == null ? "" : asked.voiceId)));
                else if (!Reaches(found.Voice))
                    result.Add(VoiceStatus(VoiceState.Failure, null, "Voice " + asked.voiceId + " is not the user's"));
                else if (!allowed(found.Voice))
                    result.Add(VoiceStatus(VoiceState.Failure, found.Voice, "Voice " + asked.voiceId + ": " + refusal));
                else
                {
                    change(found.Voice);
                    result.Add(VoiceStatus(VoiceState.Success, found.Voice, null));
                }
            }
            return result.ToArray();
        }

        /// <summary>The user's voice in progress other than v is suspended first; its status comes before v's.</summary>
        public VoiceRequestStatus[] selectVoice(Voice[] arrayOfVoice_1)
        {
            List<VoiceRequestStatus> before = new List<VoiceRequestStatus>();
            VoiceRequestStatus[] selected = EachVoice(arrayOfVoice_1,
                v => (v.status == VoiceState.Available && TranscribesVoice(v))
                    || (HoldsVoice(v) && (v.status == VoiceState.Reserved || v.status == VoiceState.Suspended || v.status == VoiceState.InProgress))
                    || (v.status == VoiceState.QA && ManagesVoice(v)),
                "it is taken by someone else or not the user's to take",
                v => {
                    foreach (StoredVoice other in store.Voices.Where(o => o.Voice != v && o.Voice.status == VoiceState.InProgress && HoldsVoice(o.Voice)))
                    {
                        other.Voice.status = VoiceState.Suspended;
                        Changed(other.Voice, "Suspended");
                        before.Add(VoiceStatus(VoiceState.Success, other.Voice, null));
                    }
                    Assign(v, VoiceState.InProgress, User.Account);
                    v.startDate = Store.Now();
                    Changed(v, "Selected");
                });
            return before.Concat(selected).ToArray();
        }

        /// <summary>Reserves to the transcriptionist with the id given, or puts back in the pool for -1.</summary>
        public VoiceRequestStatus[] reserveVoice(Voice[] arrayOfVoice_1, int int_2)
        {
            User to = store.Users.FirstOrDefault(u => u.Account.accountId == int_2);
            if (int_2 != -1 && to == null) throw new SoapFault(IdDoesNotExist, "No transcriptionist " + int_2);
            return EachVoice(arrayOfVoice_1,
                v => ((ManagesVoice(v) || ReviewsVoice(v)) && (v.status != VoiceState.Completed || !v.archived))
                    || (HoldsVoice(v) && v.status == VoiceState.InProgress),
                "only a manager or its transcriptionist may reserve it",
                v => { ToPoolOrReserve(v, to); Changed(v, to == null ? "Returned to pool" : "Reserved to " + to.Account.username); });
        }

        void ToPoolOrReserve(Voice v, User to)
        {
            if (to == null) Assign(v, VoiceState.Available, null);
            else Assign(v, VoiceState.Reserved, to.Account);
        }

        public VoiceRequestStatus[] completeVoice(Voice[] arrayOfVoice_1)
        {
            return EachVoice(arrayOfVoice_1,
                v => ((ManagesVoice(v) || ReviewsVoice(v)) && v.status != VoiceState.Completed) || (HoldsVoice(v) && v.status == VoiceState.InProgress),
                "only a manager or its transcriptionist may complete it",
                v => { v.status = VoiceState.Completed; v.endDate = Store.Now(); Changed(v, "Completed"); });
        }

        /// <summary>Incompletes the user's voice in progress, with the note, to the pool (-1) or reserved to the id given.</summary>
        public VoiceRequestStatus[] incompleteVoice(Voice[] arrayOfVoice_1, int int_2, VoiceNote VoiceNote_3)
        {
            User to = store.Users.FirstOrDefault(u => u.Account.accountId == int_2);
            if (int_2 != -1 && to == null) throw new SoapFault(IdDoesNotExist, "No transcriptionist " + int_2);
            return EachVoice(arrayOfVoice_1, v => HoldsVoice(v) && v.status == VoiceState.InProgress,
                "only its transcriptionist may incomplete it while in progress",
                v => {
                    if (VoiceNote_3 != null && !string.IsNullOrEmpty(VoiceNote_3.noteText)) AddNote(v, VoiceNote_3);
                    v.incompleted = true;
                    ToPoolOrReserve(v, to);
                    Changed(v, "Incomplete");
                });
        }

        public VoiceRequestStatus[] suspendVoice(Voice[] arrayOfVoice_1)
        {
            return EachVoice(arrayOfVoice_1, v => HoldsVoice(v) && v.status == VoiceState.InProgress,
                "only its transcriptionist may suspend it while in progress",
                v => { v.status = VoiceState.Suspended; Changed(v, "Suspended"); });
        }

        public VoiceRequestStatus[] putVoiceinQA(Voice[] arrayOfVoice_1)
        {
            return EachVoice(arrayOfVoice_1, v => HoldsVoice(v) && v.status == VoiceState.InProgress,
                "only its transcriptionist may send it to QA while in progress",
                v => { v.status = VoiceState.QA; Changed(v, "Sent to QA"); });
        }

        public VoiceRequestStatus[] returnToPool(Voice[] arrayOfVoice_1)
        {
            return EachVoice(arrayOfVoice_1, v => v.status != VoiceState.Completed
                    && (ManagesVoice(v) || (HoldsVoice(v) && v.status != VoiceState.QA)),
                "only a manager or its transcriptionist may return it to the pool",
                v => { Assign(v, VoiceState.Available, null); Changed(v, "Returned to pool"); });
        }

        /// <summary>The voice leaves the pool; its status carries no voice, the next download brings it as revoked.</summary>
        public VoiceRequestStatus[] returnToTelsarix(Voice[] arrayOfVoice_1)
        {
            return EachVoice(arrayOfVoice_1, v => v.status != VoiceState.Completed && ManagesVoice(v),
                "only a manager may return it to Telsarix",
                v => { Changed(v, "Returned to Telsarix"); v.lastRevokedDate = v.lastModifiedDate; })
                .Select(s => s.status == VoiceState.Success ? VoiceStatus(s.status, null, s.description) : s).ToArray();
        }

        /// <summary>Sets worktype, dictating physician, priority and MRN where given (empty leaves them); worktype and priority are a manager's.</summary>
        public VoiceRequestStatus[] updateVoices(Voice[] arrayOfVoice_1, string String_2, string String_3, string String_4, string String_5)
        {
            VoiceWorktype worktype = string.IsNullOrEmpty(String_2) ? null : store.FindWorktype(String_2);
            Physician physician = string.IsNullOrEmpty(String_3) ? null : store.Physicians.FirstOrDefault(p => p.id == String_3);
            if ((worktype == null && !string.IsNullOrEmpty(String_2)) || (physician == null && !string.IsNullOrEmpty(String_3)))
                throw new SoapFault(IdDoesNotExist, "No worktype " + String_2 + " or physician " + String_3);
            bool managerOnly = worktype != null || !string.IsNullOrEmpty(String_4);
            return EachVoice(arrayOfVoice_1, v => v.status != VoiceState.Completed
                    && (ManagesVoice(v) || (!managerOnly && TranscribesVoice(v))),
                "only a manager may change its worktype or priority",
                v => {
                    if (worktype != null) v.worktype = worktype;
                    if (physician != null) v.dictatingPhysician = physician;
                    if (!string.IsNullOrEmpty(String_4)) v.priority = String_4;
                    if (!string.IsNullOrEmpty(String_5)) v.mrn = String_5;
                    Changed(v, "Updated");
                });
        }

        static bool Like(string value, string wanted)
        {
            return string.IsNullOrEmpty(wanted) || (value != null && value.StartsWith(wanted, StringComparison.OrdinalIgnoreCase));
        }

        static bool Within(string date, string from, string to)
        {
            if (string.IsNullOrEmpty(from) && string.IsNullOrEmpty(to)) return true;
            if (string.IsNullOrEmpty(date)) return false;
            DateTime d = Store.ParseDate(date);
            return (string.IsNullOrEmpty(from) || d >= Store.ParseDate(from).Date)
                && (string.IsNullOrEmpty(to) || d < Store.ParseDate(to).Date.AddDays(1));
        }

        /// <summary>Voices the user reaches that meet every criterion given; with no status asked for, any status.</summary>
        public Voice[] searchVoices(VoiceSearchCriteria VoiceSearchCriteria_1)
        {
            VoiceSearchCriteria c = VoiceSearchCriteria_1;
            if (!string.IsNullOrEmpty(c.transAccount)) UsersTransAccount(c.transAccount);
            Dictionary<int, bool> statuses = new Dictionary<int, bool> {
                { VoiceState.Available, c.searchAvailable }, { VoiceState.Reserved, c.searchReserved },
                { VoiceState.InProgress, c.searchInProgress }, { VoiceState.Suspended, c.searchSuspended },
                { VoiceState.Completed, c.searchCompleted } };
            bool anyStatus = !statuses.Values.Any(b => b);
            bool anyPriority = c.searchHighPriority == c.searchNormalPriority;
            IEnumerable<Voice> found = store.Voices.Select(s => s.Voice).Where(v => !Revoked(v) && Reaches(v)
                && (string.IsNullOrEmpty(c.voiceId) || v.voiceId == c.voiceId)
                && (string.IsNullOrEmpty(c.transcriptionId) || v.transId == c.transcriptionId)
                && (string.IsNullOrEmpty(c.externalVoiceId) || v.extJobId == c.externalVoiceId)
                && (string.IsNullOrEmpty(c.transAccount) || v.transAccount == c.transAccount)
                && (string.IsNullOrEmpty(c.voiceWorktype) || v.worktype.id == c.voiceWorktype)
                && Like(v.mrn, c.mrn)
                && Like(v.dictatingPhysician == null ? null : v.dictatingPhysician.lastName, c.physicianLastName)
                && Like(v.transcriptionist == null ? null : v.transcriptionist.lastName, c.transcriptionistLastName)
                && Within(v.creationDate, c.receivedDateFrom, c.receivedDateTo)
                && Within(v.extCreationDate, c.externalCreationDateFrom, c.externalCreationDateTo)
                && (anyStatus || (statuses.ContainsKey(v.status) && statuses[v.status]))
                && (anyPriority || (v.priority == "1") == c.searchHighPriority)
                && (!c.findIncompletedJobs || v.incompleted)
                && (!c.findJobsWithNotes || v.noteCount > 0));
            return (c.maxRows > 0 ? found.Take(c.maxRows) : found).ToArray();
        }

        public Voice getVoice(int int_1)
        {
            return ReachableVoice(int_1.ToString());
        }

        public Voice getVoiceNotesAndHistory(Voice Voice_1)
        {
            return ReachableVoice(Voice_1.voiceId);
        }

        VoiceNote AddNote(Voice v, VoiceNote note)
        {
            VoiceNote kept = new VoiceNote { noteText = note.noteText, creationDate = Store.Now(), enteredBy = User.Account.username,
                enteredById = User.Account.accountId, voiceId = int.Parse(v.voiceId) };
            v.voiceNote = (v.voiceNote ?? new VoiceNote[0]).Concat(new[] { kept }).ToArray();
            v.noteCount = v.voiceNote.Length;
            return kept;
        }

        public VoiceNote insertVoiceNote(Voice Voice_1, VoiceNote VoiceNote_2)
        {
            Voice v = ReachableVoice(Voice_1.voiceId);
            VoiceNote kept = AddNote(v, VoiceNote_2);
            Changed(v, "Note added");
            return kept;
        }

        /// <summary>Users holding the transcriptionist role for the worktype; the worktype's account must be the user's.</summary>
        public Transcriptionist[] getTranscriptionistThatCanTranscribe(VoiceWorktype VoiceWorktype_1)
        {
            VoiceWorktype w = store.FindWorktype(VoiceWorktype_1.id);
            if (w == null) throw new SoapFault(IdDoesNotExist, "No worktype " + VoiceWorktype_1.id);
            UsersTransAccount(w.transAccount);
            return store.Users.Where(u => u.Roles.Any(r => r.name == "transcriptionistUR" && Split(r.worktypes).Contains(w.id)))
                .Select(u => TranscriptionistOf(u.Account, w.transAccount)).ToArray();
        }

        /// <summary>The transcriptionists of the accounts the user manages, one entry per user (in the first such account).</summary>
        public Transcriptionist[] getManagedTranscriptionists()
        {
            HashSet<string> managed = new HashSet<string>(AccountsOf("transcriptionManagerUR"));
            return store.Users.SelectMany(u => u.Roles.Where(r => r.name == "transcriptionistUR")
                    .SelectMany(r => Split(r.transAccounts)).Where(managed.Contains).Distinct()
                    .Select(a => TranscriptionistOf(u.Account, a)))
                .GroupBy(t => t.id).Select(g => g.First()).ToArray();
        }
    }
}
