/*
 * View of voices in QA status belonging to the managed accounts, with account filter entries keyed
 * by account name.
 */
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceQAView : VoiceView
	{
		public VoiceQAView()
			: base()
		{
		}

		public VoiceQAView(KeyedList accountsManage)
			: base()
		{
			foreach (SuperTransAccount sta in accountsManage)
			{
				Filter.AccountFilter.Add(sta.TransAccount.name, sta.TransAccount.name);
			}
			Filter.StatusFilter.Add(SuperVoice.Statuses.QA, SuperVoice.Statuses.QA);
		}
	}
}
