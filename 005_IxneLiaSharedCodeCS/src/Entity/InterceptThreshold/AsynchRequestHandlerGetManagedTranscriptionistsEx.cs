using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.InterceptThreshold
{
	//---------------------------------------------------------------
	// Interceptor for searching all transcriptionists that the current
	// manager manages.
	//---------------------------------------------------------------
	#region Class AsynchRequestHandlerGetManagedTranscriptionistsEx

	public class AsynchRequestHandlerGetManagedTranscriptionistsEx : AsynchRequestHandler
	{

		/// <summary>
		/// Null until DoCall has completed; it holds the Ex variant's result.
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
			// Runs synchronously; exceptions from the wrapper propagate to the caller.
			Result = TransWrapper.GetManagedTranscriptionistsEx();
		}

	}
	#endregion
}
