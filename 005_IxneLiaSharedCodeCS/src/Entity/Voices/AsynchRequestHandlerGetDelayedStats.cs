/*
 * Fetches delayed per-worktype statistics from the service, groups them with
 * VoiceStatisticsBuilderDelayed by GroupBy and stores each VoiceStatistics in Result keyed by its
 * Id.
 */
using System.Collections;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerGetDelayedStats : AsynchRequestHandler
	{
		public VoiceStatisticsBuilderDelayed.GroupBy GroupBy;
		public KeyedList Result;

		#region AsynchRequestHandler Members

		public override void DoCall()
		{
			Result = new KeyedList();
			VoiceStatisticsBuilderDelayed vsb = new VoiceStatisticsBuilderDelayed();
			VoiceWorktype[] vwt = TransWrapper.GetManagedVoiceWorktypeDelayedStats();
			ArrayList list = new ArrayList();

			// The array is copied into an ArrayList because BuildStatistics takes one.
			foreach (VoiceWorktype item in vwt)
				list.Add(item);

			ArrayList stats = vsb.BuildStatistics(list, GroupBy);

			foreach (VoiceStatistics vs in stats)
				Result.Add(vs.Id, vs);
		}

		#endregion
	}
}
