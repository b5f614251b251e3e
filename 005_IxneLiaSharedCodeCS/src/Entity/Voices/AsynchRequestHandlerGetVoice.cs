/*
 * Fetches a voice by numeric id through the TransWrapper when DoCall runs, and wraps it in a new
 * SuperVoice kept in Result.
 */
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerGetVoice : AsynchRequestHandler
	{
        public int voiceId;

        public SuperVoice Result;
		public override void DoCall()
		{
            Voice voice = TransWrapper.GetVoice(voiceId);
            Result = new SuperVoice(voice);
        }
    }
}
