using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
    /// <summary>
    /// Summary description for VoiceAllView.
    /// </summary>
    public class VoiceAllView : VoiceView
    {
		/// <summary>
		/// Adds nothing to VoiceView beyond a type of its own.
		/// </summary>
		public VoiceAllView()
		{
		}
	}
}
