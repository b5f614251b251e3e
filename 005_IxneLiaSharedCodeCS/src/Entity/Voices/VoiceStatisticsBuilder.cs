/*
 * Summarises voices into VoiceStatistics records: counts per status, an incomplete count, total
 * minutes and the oldest and newest creation dates. BuildStatistics either summarises the whole
 * view as one record, or finds the distinct values of the chosen GroupBy key. In the grouped case
 * it fills a fresh VoiceView with the matching voices for each value, summarises that view and
 * tags the record with the value as its Id.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// Counters start at zero and are only incremented by the builders; CompletedCount is the only
	/// one VoiceStatisticsBuilderDelayed fills.
	/// </summary>
	public class VoiceStatistics
	{
		public string Id;

		public DateTime Oldest;
		public DateTime Newest;

		public int UnassignedCount;
		public int ReservedCount;
		public int IncompleteCount;
		public int SuspendedCount;
		public int InProgressCount;
		public int QACount;
		public int TotalMinutes;

		public int CompletedCount;
	}

	public class VoiceStatisticsBuilder
	{
		private VoiceStatistics CalculateStats(VoiceView voiceView)
		{
			VoiceStatistics vs = new VoiceStatistics();
			ArrayList dates = new ArrayList();

			foreach (SuperVoice sv in voiceView)
			{
				// Statuses outside the six cases raise no status counter, though the voice still
				// adds minutes, a date and possibly IncompleteCount.
				switch (sv.Status)
				{
					case SuperVoice.Statuses.Completed:
						vs.CompletedCount++;
						break;
					case SuperVoice.Statuses.InProgress:
						vs.InProgressCount++;
						break;
					case SuperVoice.Statuses.QA:
						vs.QACount++;
						break;
					case SuperVoice.Statuses.Reserved:
						vs.ReservedCount++;
						break;
					case SuperVoice.Statuses.Suspended:
						vs.SuspendedCount++;
						break;
					case SuperVoice.Statuses.Available:
						vs.UnassignedCount++;
						break;
				}

				// Incompleteness is counted apart from status, so one voice can add to both
				// IncompleteCount and a status counter.
				if (sv.voice.incompleted)
					vs.IncompleteCount++;

				// Each voice's minutes are rounded by Convert.ToInt32 before summing, and halves
				// round to even. For example, 2.5 becomes 2, 3.5 becomes 4, and two voices of 0.4
				// minutes add 0.
				vs.TotalMinutes = vs.TotalMinutes + Convert.ToInt32(sv.Duration.TotalMinutes);
				dates.Add(DateUtil.ParseOracleDate(sv.voice.creationDate));
			}

			vs.Newest = DateUtil.MostRecent(dates);
			vs.Oldest = DateUtil.LeastRecent(dates);

			return vs;
		}

		/// <summary>
		/// Returns each key value once, in order of first appearance. Voices with no dictating
		/// physician are left out of that grouping, and GroupBy.None yields an empty list.
		/// </summary>
		internal ArrayList GetDistinctGroupByList(VoiceView voiceView, GroupBy groupBy)
		{
			ArrayList list = new ArrayList();

			switch (groupBy)
			{
				case GroupBy.Account:
					foreach (SuperVoice sv in voiceView)
					{
						if (!list.Contains(sv.voice.transAccount))
							list.Add(sv.voice.transAccount);
					}
					break;
				case GroupBy.DictatingPhysician:
					foreach (SuperVoice sv in voiceView)
					{
						if (sv.voice.dictatingPhysician != null && !list.Contains(sv.voice.dictatingPhysician.id))
							list.Add(sv.voice.dictatingPhysician.id);
					}
					break;
				case GroupBy.Status:
					foreach (SuperVoice sv in voiceView)
					{
						if (!list.Contains(sv.voice.status.ToString()))
							list.Add(sv.voice.status.ToString());
					}
					break;
				case GroupBy.Transcriptionist:
					foreach (SuperVoice sv in voiceView)
					{
						if (!list.Contains(sv.voice.transcriptionist.id))
							list.Add(sv.voice.transcriptionist.id);
					}
					break;
				case GroupBy.Worktype:
					foreach (SuperVoice sv in voiceView)
					{
						if (!list.Contains(sv.voice.worktype.id))
							list.Add(sv.voice.worktype.id);
					}
					break;
			}

			return list;
		}

		public ArrayList BuildStatistics(VoiceView voiceView, GroupBy groupBy)
		{
			ArrayList statsList = new ArrayList();
			ArrayList groupByList = new ArrayList();
			VoiceStatistics stats = new VoiceStatistics();

			if (groupBy != GroupBy.None)
				groupByList = GetDistinctGroupByList(voiceView, groupBy);

			VoiceView refinedVv;

			switch (groupBy)
			{
				case GroupBy.None:
					stats = CalculateStats(voiceView);
					stats.Id = "";
					statsList.Add(stats);
					break;

				// Each distinct value triggers a full pass over voiceView, so work grows with
				// values times voices. For accounts A, B, A the result is two records: A with two
				// voices and B with one.
				case GroupBy.Account:
					foreach (string tmpAccStr in groupByList)
					{
						refinedVv = new VoiceView();
						foreach (SuperVoice sv in voiceView)
						{
							if (sv.voice.transAccount == tmpAccStr)
								refinedVv.Add(sv.VoiceId, sv);
						}

						stats = CalculateStats(refinedVv);
						stats.Id = tmpAccStr;
						statsList.Add(stats);
					}
					break;

				case GroupBy.DictatingPhysician:
					foreach (string tmpPhysicianStr in groupByList)
					{
						refinedVv = new VoiceView();
						foreach (SuperVoice sv in voiceView)
						{
							if (sv.voice.dictatingPhysician != null && sv.voice.dictatingPhysician.id == tmpPhysicianStr)
								refinedVv.Add(sv.VoiceId, sv);
						}

						stats = CalculateStats(refinedVv);
						stats.Id = tmpPhysicianStr;
						statsList.Add(stats);
					}
					break;

				// Grouping and matching use voice.status as text, not sv.Status, which
				// CalculateStats uses for its counters.
				case GroupBy.Status:
					foreach (string tmpStatusStr in groupByList)
					{
						refinedVv = new VoiceView();
						foreach (SuperVoice sv in voiceView)
						{
							if (sv.voice.status.ToString() == tmpStatusStr)
								refinedVv.Add(sv.VoiceId, sv);
						}

						stats = CalculateStats(refinedVv);
						stats.Id = tmpStatusStr;
						statsList.Add(stats);
					}
					break;

				case GroupBy.Transcriptionist:
					foreach (string tmpTranscrStr in groupByList)
					{
						refinedVv = new VoiceView();
						foreach (SuperVoice sv in voiceView)
						{
							if (sv.voice.transcriptionist.id == tmpTranscrStr)
								refinedVv.Add(sv.VoiceId, sv);
						}

						stats = CalculateStats(refinedVv);
						stats.Id = tmpTranscrStr;
						statsList.Add(stats);
					}
					break;

				case GroupBy.Worktype:
					foreach (string tmpWorktypeStr in groupByList)
					{
						refinedVv = new VoiceView();
						foreach (SuperVoice sv in voiceView)
						{
							if (sv.voice.worktype.id == tmpWorktypeStr)
								refinedVv.Add(sv.VoiceId, sv);
						}

						stats = CalculateStats(refinedVv);
						stats.Id = tmpWorktypeStr;
						statsList.Add(stats);
					}
					break;
			}

			return statsList;
		}

		/// <summary>
		/// Chooses the key BuildStatistics groups by; None gives one record for the whole view.
		/// </summary>
		public enum GroupBy
		{
			None,
			Account,
			Status,
			Worktype,
			DictatingPhysician,
			Transcriptionist
		}
	}
}
