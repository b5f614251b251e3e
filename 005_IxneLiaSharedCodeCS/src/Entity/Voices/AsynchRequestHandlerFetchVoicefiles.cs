/*
 * Resolves a local file path for a voice's audio. If VoiceFiles already reports the file as local,
 * its existing filename becomes Result. Otherwise the file is fetched through the TransWrapper,
 * written into VoiceFileDirectory, and that new path becomes Result.
 */
using System;
using System.IO;

using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;
using System.Web;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerFetchVoicefiles : AsynchRequestHandler
	{
        public VoiceFiles voiceFiles = null;
        public string voiceId = null;

        public string Result;
		public override void DoCall()
		{
            if (voiceFiles.IsVoiceFileLocal(voiceId)) {
                Result = voiceFiles.GetFilename(voiceId);
            } else {
                Voice voice = new Voice();
                voice.voiceId = voiceId;
                VoiceFile voiceFile = voiceFiles.TransWrapper.GetVoiceFile(voice);
                // Only the name changes and the bytes are written as fetched: a voice "42" whose
                // file comes back with extension tsp is saved as 42.wav.
                if(voiceFile.fileExtension.Equals("tsp"))
                {
                    voiceFile.fileExtension = "wav";
                }
                string filename = Path.Combine(voiceFiles.VoiceFileDirectory, voice.voiceId + "." + voiceFile.fileExtension);
                byte[] b = voiceFile.file;
                FileUtil.WriteFile(ref filename, ref b);
                Result = filename;
            }
        }
    }
}
