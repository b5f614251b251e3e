/*
 * Builds a VoiceView whose account filter holds the names of the given managed trans accounts; the
 * parameterless constructor leaves the filter as the base class sets it.
 */
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
    /// <summary>
    /// Summary description for VoiceDictationManagementView.
    /// </summary>
    public class VoiceDictationManagementView : VoiceView
    {
		public VoiceDictationManagementView()
		{
		}

        public VoiceDictationManagementView(KeyedList managedSuperTransAccounts)
        {
            foreach(Entity.TransAccounts.SuperTransAccount sta in managedSuperTransAccounts)
            {
				// The account name serves as both the key and the value.
				Filter.AccountFilter.Add(sta.TransAccount.name, sta.TransAccount.name);
			}
        }
    }
}
