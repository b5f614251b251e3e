/*
 * View of Available voices open to the user, excluding those already in the preferred view and
 * limited by account setting and worktype filters.
 */
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoicePoolView : VoiceView
	{
		public VoicePoolView()
			: base()
		{
		}

		public VoicePoolView(Hashtable worktypesTranscribe, VoicePreferredView preferredView)
			: base()
		{
			Filter.StatusFilter.Add(SuperVoice.Statuses.Available, SuperVoice.Statuses.Available);
			Filter.VoiceViewExclusion = preferredView;
			Filter.AccountSettingFilter.Add("", "");
			// With no transcribable worktypes, a single empty-string entry is added instead of
			// worktype IDs.
			if (worktypesTranscribe.Count == 0)
			{
				Filter.WTFilter.Add("", "");
			}
			else
			{
				foreach (SuperVoiceWorktype worktypeTranscribe in worktypesTranscribe.Values)
				{
					Filter.WTFilter.Add(worktypeTranscribe.VoiceWorktype.id, worktypeTranscribe.VoiceWorktype.id);
				}
			}
		}
	}
}
