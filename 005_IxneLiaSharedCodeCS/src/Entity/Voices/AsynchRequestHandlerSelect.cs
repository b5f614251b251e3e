/*
 * Selects a single voice on the service by wrapping its underlying Voice in a one-element array.
 * It keeps the statuses in Result and merges the returned voices into the shared voice manager.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerSelect : GrindingARH
	{
		public SuperVoice voice;
		public VoiceRequestStatus[] Result;

		public override void GrindingDoCall()
		{
			Voice[] voices = new Voice[1];
			voices[0] = voice.voice;
			Result = TransWrapper.SelectVoice(voices);
			Managers.VoiceManager.GrindPartial(VoiceManagerUtil.VoiceRequestStatusArrayToSuperVoiceKeyedList(Result));
		}
	}
}
