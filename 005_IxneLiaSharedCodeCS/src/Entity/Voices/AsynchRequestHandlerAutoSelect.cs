/*
 * Picks a voice for the user automatically by trying candidates one at a time against the service.
 * GrindingDoCall first refuses when the selected view already holds an In Progress voice. It then
 * asks BuildCandidateList for an ordered list and calls SelectVoice on each candidate until one
 * does not report failure or MaxRetries attempts are used. The successful status array is kept in
 * Result and its voices are merged into the shared voice manager through GrindPartial. When no
 * attempt succeeds, a DataException is thrown instead.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class AsynchRequestHandlerAutoSelect : GrindingARH
	{
		public VoiceSelectedView SelectedView;
		public VoiceReservedView ReservedView;
		public VoicePreferredView PreferredView;
		public VoicePoolView PoolView;
		/// <summary>
		/// Upper bound on SelectVoice calls; with 0 nothing is tried and the no-voice exception
		/// follows.
		/// </summary>
		public int MaxRetries;
		public VoiceManager VoiceManager;
		public ArrayList Result;

		public override void GrindingDoCall()
		{
			SuperVoice inProgVoice = SelectedView.GetInProgressVoice();

			if (inProgVoice != null)
			{
				throw new DataException("Cannot Autoselect, voice " + inProgVoice.VoiceId + " is currently In Progress");
			}

			ArrayList candidateList = BuildCandidateList(SelectedView, ReservedView, PreferredView, PoolView);

			for (int i = 0; i < MaxRetries && i < candidateList.Count; i++)
			{
				SuperVoice candidateVoice = (SuperVoice) candidateList[i];
				Voice[] voices = new Voice[1];
				voices[0] = candidateVoice.Voice;
				VoiceRequestStatus[] voiceStatus = TransWrapper.SelectVoice(voices);
				// Only the last status in the returned array decides success or failure for this
				// candidate.
				VoiceRequestStatus vStatus = voiceStatus[voiceStatus.Length - 1];

				if (vStatus.status == vStatus.FAILURE)
				{
					Log.logEvent("Failed to autoselect " + vStatus.voice.voiceId + " - " + vStatus.description);
				}
				else
				{
					Result = new ArrayList();
					Result.AddRange(voiceStatus);
					break;
				}
			}

			if (Result == null)
			{
				throw new DataException("No Voice could be autoselected");
			}

			Managers.VoiceManager.GrindPartial(VoiceManagerUtil.VoiceRequestStatusArrayToSuperVoiceKeyedList((VoiceRequestStatus[])Result.ToArray(typeof(VoiceRequestStatus))));
		}

		/// <summary>
		/// Candidates are ordered reserved, preferred, non-hidden pool, then selected voices,
		/// skipping incompleted ones; a voice present in two views appears twice.
		/// </summary>
		internal ArrayList BuildCandidateList(VoiceSelectedView selectedView, VoiceReservedView reservedView, VoicePreferredView preferredView, VoicePoolView poolView)
		{
			ArrayList candidateList = new ArrayList();

			foreach (SuperVoice sv in reservedView)
			{
				if (!sv.Voice.incompleted)
				{
					candidateList.Add(sv);
				}
			}

			foreach (SuperVoice sv in preferredView)
			{
				if (!sv.Voice.incompleted)
				{
					candidateList.Add(sv);
				}
			}

			foreach (SuperVoice sv in poolView)
			{
				if (!sv.Hidden && !sv.Voice.incompleted)
				{
					candidateList.Add(sv);
				}
			}

			foreach (SuperVoice sv in selectedView)
			{
				if (!sv.Voice.incompleted)
				{
					candidateList.Add(sv);
				}
			}

			return candidateList;
		}
	}
}
