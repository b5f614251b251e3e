/*
 * Builds VoiceStatistics from delayed per-worktype rows, filling only CompletedCount. The result
 * is either one total record with Id "-1" or one record per distinct worktype ID.
 */
using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceStatisticsBuilderDelayed
	{
		public enum GroupBy
		{
			None,
			Worktype
		}

		public ArrayList BuildStatistics(ArrayList voiceWorktypes, GroupBy groupBy)
		{
			VoiceStatistics tempVS;
			ArrayList statsList = new ArrayList();

			if (groupBy == GroupBy.None)
			{
				tempVS = new VoiceStatistics();
				foreach (VoiceWorktype worktype in voiceWorktypes)
				{
					tempVS.CompletedCount = tempVS.CompletedCount + worktype.totalCompleted;
				}
				tempVS.Id = "-1";
				statsList.Add(tempVS);
			}
			else if (groupBy == GroupBy.Worktype)
			{
				// Rows sharing a worktype ID are merged by a linear search over the records built
				// so far, in order of first appearance. For example, rows (W1, 3), (W2, 1), (W1,
				// 2) give W1 with 5 and W2 with 1.
				foreach (VoiceWorktype worktype in voiceWorktypes)
				{
					bool match = false;
					foreach (VoiceStatistics stats in statsList)
					{
						if (stats.Id == worktype.id)
						{
							stats.CompletedCount = stats.CompletedCount + worktype.totalCompleted;
							match = true;
							break;
						}
					}
					if (!match)
					{
						tempVS = new VoiceStatistics();
						tempVS.Id = worktype.id;
						tempVS.CompletedCount = worktype.totalCompleted;
						statsList.Add(tempVS);
					}
				}
			}
			else
			{
				// Reached only by an integer cast to GroupBy outside its two members.
				throw new ApplicationException("Unrecognized groupBy value specified: " + groupBy.ToString());
			}

			return statsList;
		}
	}
}
