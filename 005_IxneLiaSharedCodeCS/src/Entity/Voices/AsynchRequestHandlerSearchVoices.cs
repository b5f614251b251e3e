/*
 * Searches voices for the user, either remotely including completed ones or within the locally
 * held pool, and leaves the resulting KeyedList in Result.
 */
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerSearchVoices : AsynchRequestHandler
	{
		public VoiceSearchCriteria VoiceSearchCriteria = new VoiceSearchCriteria();
		public bool IncludeCompleted;
		public KeyedList Voices;
		public SuperUserRelationships UserRelationships;
		public int UserId;
		public KeyedList Result;

		public override void DoCall()
		{
			Log.logEvent("SearchVoice started");

			// Overwrites any maxRows the caller set with 300.
			VoiceSearchCriteria.maxRows = 300;
			KeyedList searchedvoices = new KeyedList();

			KeyedList allVoicesForUser;

			if (IncludeCompleted)
			{
				Voice[] queryvoices = transWrapper.SearchVoices(VoiceSearchCriteria);

				foreach (Voice v in queryvoices)
					searchedvoices.Add(v.voiceId, new SuperVoice(v));

				// GrindPartial is skipped when the search found nothing.
				if (searchedvoices.Count > 0)
				{
					Managers.VoiceManager.GrindPartial(searchedvoices);
				}

				// Voices already in the manager are returned as its existing instances; new ones
				// get UserId and UserRelationships.
				allVoicesForUser = VoiceManagerUtil.MatchVoicesAndSetUserRelationships(Managers.VoiceManager.Voices, searchedvoices, UserRelationships, UserId);
			}
			else
			{
				// Without completed voices, the search runs only over Voices, which the caller
				// must set.
				LocalPoolSearcher lps = new LocalPoolSearcher();
				lps.VoicePool = Voices;
				allVoicesForUser = lps.SearchVoices(VoiceSearchCriteria);
			}

			Log.logEvent("SearchVoice Complete");
			Result = allVoicesForUser;
		}
	}
}
