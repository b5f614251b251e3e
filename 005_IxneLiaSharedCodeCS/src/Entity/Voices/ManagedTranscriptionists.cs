/*
 * Lazily loaded list of transcriptionists. GetList returns an unstarted request bound to the voice
 * manager's TransWrapper and to this list. When that request runs, it fetches transcriptionists
 * from the service only if the list reports its remote list as uninitialized, and caches them
 * keyed by id. Later runs reuse that cache. ResetRemoteList clears the cache.
 */
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices 
{
	/// <summary>
	/// Summary description for ManagedTranscriptionists.
	/// </summary>
	public class ManagedTranscriptionists : LazyLoadedList
	{
		public override IxneLia.SharedCodeCS.WebService.AsynchRequestHandler GetList()
		{

			ManagedTranscriptionistsAsynch request = new ManagedTranscriptionistsAsynch();
			// Requires Managers.VoiceManager to have been created by Managers.Initialize.
			// Otherwise this line throws on a null reference.
			request.TransWrapper = Managers.VoiceManager.transWrapper;
			request.ManagedTranscriptionists = this;
			return request;
		}

		public override void ResetRemoteList()
		{
			remoteList = null;
		}
	}

	public class ManagedTranscriptionistsAsynch : IxneLia.SharedCodeCS.WebService.AsynchRequestHandler
	{
		public KeyedList Result = new KeyedList();
		public ManagedTranscriptionists ManagedTranscriptionists;

		public override void DoCall()
		{
			// Fills the owning list's cache in place, so every request built from the same list
			// shares one fetch.
			if (!ManagedTranscriptionists.IsRemoteListInitialized)
			{
				Transcriptionist[] mtList = TransWrapper.GetManagedTranscriptionists();
				ManagedTranscriptionists.remoteList = new KeyedList();
				foreach (Transcriptionist t in mtList) ManagedTranscriptionists.remoteList.Add(t.id, t);
			}
			Result = ManagedTranscriptionists.remoteList;
		}
	}
}
