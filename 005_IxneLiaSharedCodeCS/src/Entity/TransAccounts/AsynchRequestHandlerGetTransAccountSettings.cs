/*
 * Loads a transcription account's settings from the web service into the TransAccountSettings
 * object it was given, then hands that same object back as Result. Fetched names and values go
 * into a new KeyedList stored as remoteList. Once the list is initialized, later calls skip the
 * service entirely.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
    using System.Collections;
    using IxneLia.SharedCodeCS.Managers;
    using IxneLia.SharedCodeCS.Util;
    using IxneLia.SharedCodeCS.WebService;

    /// <summary>
    /// Summary description for AsynchRequestHandlerGetTransAccountSettings.
    /// </summary>
    public class AsynchRequestHandlerGetTransAccountSettings : AsynchRequestHandler
    {
        public TransAccountSettings TransAccountSettings;
        public string transAccount;
        public TransAccountSettings Result;

        public override void DoCall()
        {
            // TransAccountSettings must be set before DoCall. TransAccountSettings.GetList(string)
            // sets it along with transAccount and TransWrapper.
            if (! this.TransAccountSettings.IsRemoteListInitialized)
            {
                ArrayList tas = transWrapper.getTransAccountSettings(transAccount);
    
                this.TransAccountSettings.remoteList = new KeyedList();

                foreach (TransAccountSetting setting in tas)
                    this.TransAccountSettings.remoteList.Add(setting.name, setting.settingValue);
            }

            Result = this.TransAccountSettings;
        }
    }
}
