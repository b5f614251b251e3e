/*
 * Loads a voice's notes and history and merges that voice into the shared voice manager. It then
 * puts in Result either the manager's own instance, when the manager already holds that voice ID,
 * or else the fetched copy stamped with UserId and UserRelationships by
 * MatchVoicesAndSetUserRelationships.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerGetNotesAndHistory : GrindingARH
	{
		public Voice voice;
		public SuperUserRelationships UserRelationships;
		public int UserId;
		public SuperVoice Result;

		public override void GrindingDoCall()
		{
			Voice voiceWithNotes = TransWrapper.GetVoiceNotesAndHistory(voice);

			SuperVoice dummyVoice = new SuperVoice(voiceWithNotes);
			KeyedList grouChSet = new KeyedList();
			grouChSet.Add(dummyVoice.voice.voiceId, dummyVoice);
			Managers.VoiceManager.GrindPartial(grouChSet);
			KeyedList matchedVoices = VoiceManagerUtil.MatchVoicesAndSetUserRelationships(Managers.VoiceManager.Voices, grouChSet, UserRelationships, UserId);
			Result = (SuperVoice) matchedVoices[0];
		}
	}
}
