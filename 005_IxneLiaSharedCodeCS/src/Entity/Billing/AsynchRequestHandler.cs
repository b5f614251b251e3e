using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.InterceptThreshold;

namespace IxneLia.SharedCodeCS.Entity.Billing
{
	/// <summary>
	/// This is a handler for the SOAP calls
	/// </summary>
	public class AsynchRequestHandlerMTPayRates : AsynchRequestHandler
	{
		public Transcriptionist[]	Result = null ;

		public override void DoCall()
		{
			Result = TransWrapper.GetManagedTranscriptionistsPayRates();
		}
	}




	/// <summary>
	/// This is a handler for the SOAP calls
	/// </summary>
	public class AsynchRequestHandlerMTPayRatesEx : AsynchRequestHandler
	{
		public Transcriptionist[]	Result = null;
		public string				transcptionist = null;
		public string				transAccount = null;
		public string				from = null;
		public string				to = null;
		



		public override void DoCall()
		{
			// An empty or blank date bound is sent to the service as "N".
			if( ( string.IsNullOrEmpty(from) ) || ( string.IsNullOrWhiteSpace(from) ) )
			{
				from = "N";
			}

			if( ( string.IsNullOrEmpty(to) ) || ( string.IsNullOrWhiteSpace(to) ) )
			{
				to = "N";
			}            
			Result = TransWrapper.GetManagedTranscriptionistsPayRatesEx( transcptionist, transAccount, from, to );
		}

	}



	/// <summary>
	/// This is a handler for the SOAP calls
	/// </summary>
	public class AsynchRequestHandlerUpdateMTPayRates : AsynchRequestHandler
	{
		public System.Collections.ArrayList		selectedTranscriptionist = null;

		public override void DoCall()
		{
			// Sends one service call per item, in list order; if one call throws, the remaining
			// items are not sent. A null list throws NullReferenceException.
			foreach( Transcriptionist tapr in selectedTranscriptionist )
			{
				TransWrapper.UpdateManagedTranscriptionistsPayRates( tapr );
			}

		}
	}


	/// <summary>
	/// This is a handler for the SOAP calls
	/// </summary>
	public class AsynchRequestHandlerQAReviewerPayRates : AsynchRequestHandler
	{
		public QAReviewer[]	Result = null ;

		public override void DoCall()
		{
			Result = TransWrapper.GetManagedQAReviewersPayRates();
		}
	}


	/// <summary>
	/// This is a handler for the SOAP calls
	/// </summary>
	public class AsynchRequestHandlerUpdateQAPayRates : AsynchRequestHandler
	{
		public System.Collections.ArrayList		selectedQAUser = null;

		public override void DoCall()
		{
			// One call per reviewer, in order; a failure stops the remaining updates.
			foreach( QAReviewer qapr in selectedQAUser )
			{
				TransWrapper.UpdateManagedQAReviewerPayRates( qapr );
			}

		}
	}

}
