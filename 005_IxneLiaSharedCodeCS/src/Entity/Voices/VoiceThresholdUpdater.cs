/*
 * Background loop that every 30 seconds reads the ThresholdStatus of each voice in Voices inside a
 * logged "Updating thresholds" entry.
 */
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceThresholdUpdater : LoopingThread
	{
		internal KeyedList voices = null;

		public VoiceThresholdUpdater()
			: base()
		{
			Name = "VoiceThresholdUpdater";
			SleepMilliseconds = 30000;
		}

		public KeyedList Voices
		{
			get
			{
				return voices;
			}
			set
			{
				voices = value;
			}
		}

		public override bool DoLoop()
		{
			IxneLia.SharedCode2.LogEntry logEntry = IxneLia.SharedCode2.Log.createLogEntry("Updating thresholds...");
			SuperVoice.ThresholdStatuses status = SuperVoice.ThresholdStatuses.Normal;

			// Voices must be assigned before the first loop; each SuperVoice's ThresholdStatus
			// getter is evaluated once per pass.
			foreach (SuperVoice sv in Voices)
			{
				status = sv.ThresholdStatus;
			}
			logEntry.Flush("done");
			return true;
		}

	}
}
