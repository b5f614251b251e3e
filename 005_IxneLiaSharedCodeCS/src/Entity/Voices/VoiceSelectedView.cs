/*
 * View of one user's In Progress and Suspended voices, whose MT filter is keyed by that user ID as
 * text.
 */
namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceSelectedView : VoiceView
	{
		public VoiceSelectedView()
			: base()
		{
		}

		public VoiceSelectedView(int userId)
			: base()
		{
			Filter.StatusFilter.Add(SuperVoice.Statuses.InProgress, SuperVoice.Statuses.InProgress);
			Filter.StatusFilter.Add(SuperVoice.Statuses.Suspended, SuperVoice.Statuses.Suspended);
			Filter.MTFilter.Add(userId.ToString(), userId.ToString());
		}

		/// <summary>
		/// Returns the first In Progress voice in enumeration order, or null; Suspended voices are
		/// passed over. AutoSelect relies on this to refuse a new selection.
		/// </summary>
		public SuperVoice GetInProgressVoice()
		{
			foreach (SuperVoice sv in this)
			{
				if (sv.Status == SuperVoice.Statuses.InProgress)
				{
					return sv;
				}
			}
			return null;
		}
	}
}
