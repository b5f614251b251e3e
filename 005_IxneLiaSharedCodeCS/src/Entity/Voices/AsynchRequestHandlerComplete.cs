/*
 * Completes the given voices on the service, keeps the returned statuses in Result and merges the
 * returned voices into the shared voice manager.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerComplete : GrindingARH
	{
		public Voice[] voices;
		public VoiceRequestStatus[] Result;

		public override void GrindingDoCall()
		{
			Result = TransWrapper.CompleteVoice(voices);
			Managers.VoiceManager.GrindPartial(VoiceManagerUtil.VoiceRequestStatusArrayToSuperVoiceKeyedList(Result));
		}
	}
}
