using System;
using System.Collections;

using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// An empty filter list means no restriction on that field; a voice must pass every list that
	/// is not empty.
	/// </summary>
	public class VoiceViewFilter : ICloneable
	{
		KeyedList accountSettingFilter = new KeyedList();
		KeyedList statusFilter = new KeyedList();
		KeyedList accountFilter = new KeyedList();
		KeyedList wtFilter = new KeyedList();
		KeyedList mtFilter = new KeyedList();
		KeyedList mdFilter = new KeyedList();
		VoiceView voiceViewExclusion = null;


		/// <summary>
		/// A KeyedList where you can specify which account settings you 
		/// want to check on the voice's transcription account.
		/// Key: SubWord account setting name (ie. "NodeVisibility.Voice.Pool")
		/// Value: required state (int)
		/// </summary>
		public KeyedList AccountSettingFilter
		{
			get { return accountSettingFilter; }
			set { accountSettingFilter = value; }
		}
		/// <summary>
		/// A sorted dictionary where you can specify which statuses you 
		/// want to include in the VoiceView.
		/// Key: status (SuperVoice.Statuses)
		/// Value: status (SuperVoice.Statuses)
		/// </summary>
		public KeyedList StatusFilter
		{
			get { return statusFilter; }
			set { statusFilter = value; }
		}
		/// <summary>
		/// A sorted dictionary where you can specify which TranscriptionAccounts you 
		/// want to include in the VoiceView.
		/// Key: accountID (string)
		/// Value: account ID (string)
		/// </summary>
		public KeyedList AccountFilter
		{
			get { return accountFilter; }
			set { accountFilter = value; }
		}
		/// <summary>
		/// A sorted dictionary where you can specify which WorkTypes you 
		/// want to include in the VoiceView.
		/// Key: worktypeID (string)
		/// Value: worktypeID (string)
		/// </summary>
		public KeyedList WTFilter
		{
			get { return wtFilter; }
			set { wtFilter = value; }
		}
		/// <summary>
		/// A sorted dictionary where you can specify which Transcriptionists you 
		/// want to include in the VoiceView.
		/// Key: userID (string)
		/// Value: userID (string)
		/// </summary>
		public KeyedList MTFilter
		{
			get { return mtFilter; }
			set { mtFilter = value; }
		}
		/// <summary>
		/// A sorted dictionary where you can specify which Dictating Physicians you 
		/// want to include in the VoiceView.
		/// Key: userID (string)
		/// Value: userID (string)
		/// </summary>
		public KeyedList MDFilter
		{
			get { return mdFilter; }
			set { mdFilter = value; }
		}
		/// <summary>
		/// A VoiceView instance that, if filled with VoiceIds, 
		/// will be used to exclude those Voices when filtering.
		/// </summary>
		public VoiceView VoiceViewExclusion
		{
			get{ return voiceViewExclusion; }
			set{ voiceViewExclusion = value; }
		}

		/// <summary>
		/// Builds a VoiceViewFilter based on a PreferredRule.
		/// </summary>
		/// <param name="rule"></param>
		/// <param name="voiceWorktypes"></param>
		public static VoiceViewFilter CreateInstance(PreferredRule rule, Hashtable voiceWorktypes)
		{
			if (rule == null)
			{
				throw new ApplicationException("The rule cannot be null");
			}

			VoiceViewFilter filter = new VoiceViewFilter();

			// add the checking physician 
			if (!rule.dictatingPhysician.Equals("0"))
			{
				filter.MDFilter.Add(rule.dictatingPhysician, rule.dictatingPhysician);
			}

			// add the voiceworktype 
			if (!rule.voiceWorktype.Equals("0"))
			{
				// A worktype is added only if it is among the worktypes the user can transcribe.
				bool found = false;

				// make sure the voiceworktype ID points to a translatable voiceworktype
				// the database gets screwed up sometimes
				foreach (SuperVoiceWorktype worktype in voiceWorktypes.Values)
				{
					if (worktype.VoiceWorktype.id.Equals(rule.voiceWorktype))
					{
						found = true;
						filter.WTFilter.Add(rule.voiceWorktype, rule.voiceWorktype);
					}
				}

				if (!found)
				{
					// this causes the filter NOT to include the specified WT
					filter.WTFilter.Add("", "");
				}
			}
			// no specified voiceworktype, then use any that the user can transcribe
			else 
			{
				// A rule with no worktype matches any worktype the user can transcribe; if the
				// user has none, the filter matches no worktype.
				foreach (SuperVoiceWorktype worktype in voiceWorktypes.Values)
				{
					filter.WTFilter.Add(worktype.VoiceWorktype.id, worktype.VoiceWorktype.id);
				}

				if (filter.WTFilter.Count == 0)
				{
					// this causes the filter NOT to include any WT
					filter.WTFilter.Add("", "");
				}
			}
			
			// Rule views only ever hold available voices.
			filter.StatusFilter.Add(SuperVoice.Statuses.Available, SuperVoice.Statuses.Available);
						
			return filter;
		}
		
		/// <summary>
		/// Cheks whether a Voice matches the current filtering criteria
		/// </summary>
		/// <param name="sv">The Voice that needs to be filtered</param>
		/// <returns>true or false for success of a match</returns>
		public bool IsMatch(SuperVoice sv)
		{
			bool isMatching = true;

			// The exclusion check comes first, so an excluded voice is rejected whatever the other
			// lists hold.
			if (VoiceViewExclusion != null && VoiceViewExclusion.Contains(sv.VoiceId))
				return false;

			if (statusFilter.Count > 0)
			{
				if (!statusFilter.Contains((SuperVoice.Statuses) sv.Voice.status))
				{
					return false;
				}
			}

			if (accountSettingFilter.Count > 0)
			{
				// Only the list's count is checked, not its keys or values: any entry turns on the
				// pool-visibility check. An account whose setting is 0 is excluded, and a missing
				// setting counts as 1, which means visible.
				if (Managers.TransAccountManager.GetTransAccount(sv.Voice.transAccount).Settings.GetSetting(TransAccounts.TransAccountSettings.NodeVisibilityVoicePool, 1) == 0)
				{
					return false;
				}
			}

			if (accountFilter.Count > 0)
			{
				if (!accountFilter.Contains(sv.Voice.transAccount))
				{
					return false;
				}
			}

			if (mdFilter.Count > 0)
			{
				if(!mdFilter.Contains(sv.Voice.dictatingPhysician.id))
				{
					return false;
				}
			}

			if (wtFilter.Count > 0)
			{
				if(!wtFilter.Contains(sv.Voice.worktype.id))
				{
					return false;
				}
			}

			if (mtFilter.Count > 0)
			{
				if (!mtFilter.Contains(sv.Voice.transcriptionist.id))
				{
					return false;
				}
			}
	
			return isMatching;
		}


		/// <summary>
		/// Clones the filter, giving the copy its own filter lists.
		/// </summary>
		/// <returns>A copy of the VoiceViewFilter object</returns>
		public object Clone()
		{
			// MemberwiseClone shares the exclusion view with the original; the filter lists are
			// copied so that editing the clone's lists leaves the original unchanged.
			VoiceViewFilter clone = (VoiceViewFilter) this.MemberwiseClone();

			clone.AccountSettingFilter = (KeyedList) this.AccountSettingFilter.Clone();
			clone.AccountFilter = (KeyedList) this.AccountFilter.Clone();
			clone.MDFilter = (KeyedList) this.MDFilter.Clone();
			clone.MTFilter = (KeyedList) this.MTFilter.Clone();
			clone.StatusFilter = (KeyedList) this.StatusFilter.Clone();
			clone.WTFilter = (KeyedList) this.WTFilter.Clone();
			//dont need to clone the VoiceViewExclusion

			return clone;
		}
	}
}
