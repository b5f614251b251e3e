/*
 * Marks the given voices incomplete on the service, passing the destination and note through
 * unchanged. It keeps the returned statuses in Result and merges the returned voices into the
 * shared voice manager.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerIncomplete : GrindingARH
	{
		public Voice[] voices;
		public VoiceNote note;
		public int incompleteDestination;
		public VoiceRequestStatus[] Result;

		public override void GrindingDoCall()
		{
			Result = TransWrapper.IncompleteVoice(voices, incompleteDestination, note);
			Managers.VoiceManager.GrindPartial(VoiceManagerUtil.VoiceRequestStatusArrayToSuperVoiceKeyedList(Result));
		}
	}
}
