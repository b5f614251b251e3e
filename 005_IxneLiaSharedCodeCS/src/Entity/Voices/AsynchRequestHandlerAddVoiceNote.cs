/*
 * Inserts the given voice note for the given voice through the handler's TransWrapper when DoCall
 * runs, and keeps the returned note in Result.
 */
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerAddVoiceNote : AsynchRequestHandler
	{
        public Voice voice;
        public VoiceNote voiceNote;
        
        public VoiceNote Result;
		public override void DoCall()
		{
			Result = TransWrapper.InsertVoiceNote(voice, voiceNote);
        }
    }
}
