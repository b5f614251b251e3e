/*
 * View of Reserved voices whose MT filter is keyed by the given user ID as text.
 */
namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceReservedView : VoiceView
	{
		public VoiceReservedView()
			: base()
		{
		}

		public VoiceReservedView(int userId)
			: base()
		{
			Filter.MTFilter.Add(userId.ToString(), userId.ToString());
			Filter.StatusFilter.Add(SuperVoice.Statuses.Reserved, SuperVoice.Statuses.Reserved);
		}
	}
}
