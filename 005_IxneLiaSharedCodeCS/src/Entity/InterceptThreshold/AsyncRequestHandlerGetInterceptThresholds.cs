/*
 * Fetches intercept thresholds into Result. The plain call is used when both filters are null;
 * otherwise the Ex call gets both, and either of them may be null.
 */
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.InterceptThreshold
{
	public class AsyncRequestHandlerGetInterceptThresholds : AsynchRequestHandler
	{
		public Intercept[] Result = null;
		public string transcptionist = null;
		public string transAccount = null;

		public override void DoCall()
		{
			if (transcptionist == null && transAccount == null)
			{
				Result = transWrapper.GetInterceptThresholds(); 
			}
			else
			{
				Result = transWrapper.GetInterceptThresholdsEx(transcptionist, transAccount);
			}
        }
    }
}
