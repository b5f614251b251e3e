/*
 * Helpers that turn service status arrays into SuperVoice lists keyed by voice ID, and that
 * reconcile freshly fetched voices with those already held.
 */
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceManagerUtil
	{
		/// <summary>
		/// Statuses with a null voice are skipped, so the list can be shorter than the input; an
		/// empty array gives an empty list.
		/// </summary>
		public static KeyedList VoiceRequestStatusArrayToSuperVoiceKeyedList(VoiceRequestStatus[] vrses)
		{
			KeyedList superVoices = new KeyedList();

			foreach (VoiceRequestStatus vrs in vrses)
			{
				if (vrs.voice != null)
					superVoices.Add(vrs.voice.voiceId, new SuperVoice(vrs.voice));
			}

			return superVoices;
		}

		//searchs the availablevoices list for the voice
		//setting userRelationships and userid for voices
		//found
		public static KeyedList MatchVoicesAndSetUserRelationships(KeyedList voices, KeyedList voicesToMatch, SuperUserRelationships userRelationships, int userId)
		{
			KeyedList matchedVoices = new KeyedList();

			// Where the lookup in voices yields a voice, that existing instance is returned
			// untouched. Only voices not found there are returned as given and receive userId and
			// userRelationships.
			foreach (SuperVoice searchedVoice in voicesToMatch)
			{
				SuperVoice av = (SuperVoice) voices[searchedVoice.VoiceId];
				if (av != null)
				{
					matchedVoices.Add(av.VoiceId, av);
				}
				else
				{
					matchedVoices.Add(searchedVoice.VoiceId, searchedVoice);
					searchedVoice.userId = userId;
					searchedVoice.userRelationships = userRelationships;
				}
			}
			return matchedVoices;
		}
	}
}
