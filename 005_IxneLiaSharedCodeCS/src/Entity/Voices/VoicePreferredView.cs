/*
 * Voice view that applies no filters of its own.
 */
namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoicePreferredView : VoiceView
	{
		public VoicePreferredView()
			: base()
		{
		}
	}
}
