namespace IxneLia.SharedCodeCS.Util
{
	public interface IUpdateAgentInvoker
	{
		
		
		/// <summary>
		/// This method should be called to implement updating an application the next time it is started.
		/// </summary>
		bool UpdateAppOnExit();
	}
}
