/*
 * Applies new worktype, physician, priority and MRN values to a set of voices on the service. It
 * then keeps the statuses in Result and merges the returned voices into the shared voice manager.
 */
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerUpdate : GrindingARH
	{
		public SuperVoice[] superVoices;
		public VoiceRequestStatus[] Result;
		public VoiceManager vm;
		public string newVoiceWorkType;
		public string newPhysicianId;
		public string newPriority;
		public string newMRN;

		public override void GrindingDoCall()
		{
			// Unwraps each SuperVoice into its Voice, keeping the array order of superVoices.
			Voice[] voices = new Voice[superVoices.Length];
			int i = 0;

			foreach (SuperVoice sv in superVoices)
			{
				voices[i] = sv.voice;
				i++;
			}

			Result = TransWrapper.UpdateVoices(voices, newVoiceWorkType, newPhysicianId, newPriority, newMRN);

			Managers.VoiceManager.GrindPartial(VoiceManagerUtil.VoiceRequestStatusArrayToSuperVoiceKeyedList(Result));
		}
	}
}
