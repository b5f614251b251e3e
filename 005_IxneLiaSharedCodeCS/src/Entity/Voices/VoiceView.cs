/*
 * Keyed collection of SuperVoice objects carrying a VoiceViewFilter, with helpers that extract the
 * distinct accounts, dictating physicians, statuses, transcriptionists and worktypes present in
 * it. Each helper walks Values once and keys entries by name, ID or status so each appears once.
 * It wraps them in the matching Super type and, except for statuses, sorts the result with that
 * type's comparer.
 */
using System;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Physicians;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceView : View
	{
		/// <summary>
		/// Starts as an empty filter, so the subclasses can add entries in their constructors
		/// without creating one.
		/// </summary>
		VoiceViewFilter filter = new VoiceViewFilter();

		public VoiceView()
			: base()
		{

		}

		public VoiceView(VoiceViewFilter filter)
			: base()
		{
			this.filter = filter;
		}

		public VoiceViewFilter Filter
		{
			get
			{
				return filter;
			}
			set
			{
				filter = value;
			}
		}

		/// <summary>
		/// Voices with a null account name are skipped; each entry is a new SuperTransAccount
		/// holding only the name.
		/// </summary>
		public KeyedList GetAccounts()
		{
			KeyedList accounts = new KeyedList();

			foreach (SuperVoice sv in Values)
			{
				if (!(sv.Voice.transAccount == null))
				if (!accounts.Contains(sv.Voice.transAccount))
				{
					SuperTransAccount transaccount = new SuperTransAccount(new TransAccount());
					transaccount.TransAccount.name = sv.Voice.transAccount;
					accounts.Add(sv.Voice.transAccount, transaccount);
				}
			}

			accounts.Sort(new SuperTransAccountComparer());
			return accounts;
		}

		public KeyedList GetDictatingPhysicians()
		{
			KeyedList physicianList = new KeyedList();
			// Voices with no physician, or with a physician whose ID is null, are skipped.
			foreach (SuperVoice sv in Values)
				if (sv.voice.dictatingPhysician != null && sv.voice.dictatingPhysician.id != null)
					if (!physicianList.Contains(sv.voice.dictatingPhysician.id))
						physicianList.Add(sv.voice.dictatingPhysician.id, new SuperPhysician(sv.voice.dictatingPhysician));
			physicianList.Sort(new SuperPhysicianComparer());
			return physicianList;
		}

		/// <summary>
		/// Keyed by the status itself and left in order of first appearance, unsorted.
		/// </summary>
		public KeyedList GetStatuses()
		{
			KeyedList statusList = new KeyedList();
			foreach (SuperVoice sv in Values)
				if (!statusList.Contains(sv.Status))
					statusList.Add(sv.Status, sv.Status);
			return statusList;
		}

		public KeyedList GetTranscriptionists()
		{
			KeyedList transcriptionistList = new KeyedList();
			foreach (SuperVoice sv in Values)
				if (sv.voice.transcriptionist != null && sv.voice.transcriptionist.id != null)
					if (!transcriptionistList.Contains(sv.voice.transcriptionist.id))
						transcriptionistList.Add(sv.voice.transcriptionist.id, new SuperTranscriptionist(sv.voice.transcriptionist));
			transcriptionistList.Sort(new SuperTranscriptionistComparer());
			return transcriptionistList;
		}

		public KeyedList GetWorktypes()
		{
			KeyedList worktypesList = new KeyedList();
			// As with transcriptionists, a voice is skipped when its worktype or the worktype ID
			// is null.
			foreach (SuperVoice sv in Values)
				if (sv.voice.worktype != null && sv.voice.worktype.id != null)
					if (!worktypesList.Contains(sv.voice.worktype.id))
						worktypesList.Add(sv.voice.worktype.id, new SuperVoiceWorktype(sv.voice.worktype));
			worktypesList.Sort(new SuperVoiceWorktypeComparer());
			return worktypesList;
		}
	}
}
