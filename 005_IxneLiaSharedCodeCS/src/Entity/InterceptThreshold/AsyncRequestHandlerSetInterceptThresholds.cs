using System.Collections;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.InterceptThreshold
{
	//---------------------------------------------------------------
	// Interceptor for setting intercept thresholds.
	//---------------------------------------------------------------
	#region Class AsyncRequestHandlerSetInterceptThresholds 
	public class AsyncRequestHandlerSetInterceptThresholds : AsynchRequestHandler
	{
		/// <summary>
		/// Must be set before DoCall; a null list throws in the foreach, and an empty list sends
		/// nothing.
		/// </summary>
		public ArrayList Incpts = null;

		//-------------------------------------------------------------
		// METHOD : DoCall
		//
		//   Perform synchronous call to web server to set each intercept threshold.
		//
		//----------------------------------------------------------------
		public override void DoCall()
		{
			// One web call per threshold; a failure part-way leaves earlier thresholds already
			// saved.
			foreach(Intercept l_incpt in Incpts)
			{
				transWrapper.SetInterceptThresholds(l_incpt);
			}				
		}
	}
	#endregion
}
