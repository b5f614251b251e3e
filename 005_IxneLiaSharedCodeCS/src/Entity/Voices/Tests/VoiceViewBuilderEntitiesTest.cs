/*
 * Builds two in-progress voices, one for transcriptionist 7 and one for 8. BuildTempViews runs
 * with 7 and otherwise empty inputs, then DeltaViews runs into fresh views. The selected view must
 * hold only the voice of 7, as the same instance, while the all view holds both.
 */
using System.Collections;
using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	/// <summary>
	/// Builds the voice views from a few voices made here, as a grind does, without the mock
	/// download files.
	/// </summary>
	[TestFixture]
	public class VoiceViewBuilderEntitiesTest
	{
		/// <summary>
		/// Only id, InProgress status and transcriptionist id are set; sv.voice and its
		/// transcriptionist must already exist after construction.
		/// </summary>
		private SuperVoice NewVoice(string id, string transcriptionistId)
		{
			SuperVoice sv = new SuperVoice();
			sv.voice.voiceId = id;
			sv.voice.status = (int) SuperVoice.Statuses.InProgress;
			sv.voice.transcriptionist.id = transcriptionistId;
			return sv;
		}

		[Test]
		public void BuildAndDelta_SelectedViewHoldsOnlyTheUsersVoice()
		{
			KeyedList voices = new KeyedList();
			SuperVoice mine = NewVoice("1", "7");
			voices.Add("1", mine);
			voices.Add("2", NewVoice("2", "8"));

			VoiceViewBuilder builder = new VoiceViewBuilder();
			// The 7 passed here matches the transcriptionist of "mine" only.
			builder.BuildTempViews(voices, new ArrayList(), 7, new PreferredRule[0], new KeyedList(), new Hashtable());
			VoiceSelectedView selected = new VoiceSelectedView();
			VoiceAllView all = new VoiceAllView();
			builder.DeltaViews(selected, new VoiceReservedView(), new VoicePreferredView(), new VoicePoolView(),
				new DynamicVoiceViews(), new VoiceDictationManagementView(), new VoiceQAView(), all);

			Assert.AreEqual(1, selected.Count);
			Assert.AreSame(mine, selected["1"]);
			Assert.AreEqual(2, all.Count);
		}
	}
}
