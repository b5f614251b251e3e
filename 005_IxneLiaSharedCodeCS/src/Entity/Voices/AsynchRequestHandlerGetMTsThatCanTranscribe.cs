/*
 * Asks the TransWrapper which transcriptionists can transcribe the given voice worktype when
 * DoCall runs, and keeps the returned array in Result.
 */
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
    public class AsynchRequestHandlerGetMTsThatCanTranscribe : AsynchRequestHandler
    {
        public VoiceWorktype voiceWorktype;

        public Transcriptionist[] Result;
        public override void DoCall()
        {
            Result = TransWrapper.GetTranscriptionistsThatCanTranscribe(voiceWorktype);
        }
    }
}
