/*
 * Three run states, Stopped, Running and Stopping, with values 0 to 2.
 */
namespace IxneLia.SharedCodeCS.Util
{
	public enum States
	{
		Stopped,
		Running,
		Stopping
	}
}
