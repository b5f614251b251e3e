using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.InterceptThreshold
{
	//---------------------------------------------------------------
	// Interceptor for searching all transcriptionists that the current
	// manager manages.
	//---------------------------------------------------------------
	#region Class AsynchRequestHandlerGetManagedTranscriptionists

	public class AsynchRequestHandlerGetManagedTranscriptionists : AsynchRequestHandler
	{

		/// <summary>
		/// Null until DoCall has completed; it holds whatever array the service wrapper returns.
		/// </summary>
		public Transcriptionist[] Result = null;

		//-------------------------------------------------------------
		// METHOD : DoCall
		//
		//   Perform synchronous call to web server to get the managed transcriptionists.
		//
		//----------------------------------------------------------------
		public override void DoCall()
		{
			// Runs synchronously on the caller's thread; exceptions from the wrapper propagate to
			// the caller.
			Result = TransWrapper.GetManagedTranscriptionists();
		}

	}
	#endregion
}
