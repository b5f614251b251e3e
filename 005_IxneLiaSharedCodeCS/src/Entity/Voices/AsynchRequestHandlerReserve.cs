/*
 * Reserves the given voices to destinationId on the service, keeps the returned statuses in Result
 * and merges the returned voices into the shared voice manager.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerReserve : GrindingARH
	{
		public Voice[] voices;
		public VoiceRequestStatus[] Result;
		public int destinationId;

		public override void GrindingDoCall()
		{
			Result = TransWrapper.ReserveVoice(voices, destinationId);
			Managers.VoiceManager.GrindPartial(VoiceManagerUtil.VoiceRequestStatusArrayToSuperVoiceKeyedList(Result));
		}
	}
}
