/*
 * Merges one downloaded batch into a keyed list of SuperVoice objects, keyed by voice id, which
 * the caller assigns through Voices before calling UpdateVoices. UpdateVoices works in a fixed
 * order: it drops voices of revoked worktypes, adds or updates voices for new worktypes, drops
 * revoked voices, adds or updates modified voices, drops voices whose status is Completed, and
 * then stamps every remaining voice with the current user and relationships. Removed voices raise
 * OnDeleted and updated ones raise OnChanged. Along the way it records the latest revoked and
 * modified dates in the batch, which the caller reads back through RevokedLastModified and
 * ModifiedLastModified.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Managers;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceGrinder {
		/// <summary>
		/// Assigned by VoiceManager from its own Voices before UpdateVoices runs. Every add and
		/// remove below works on this list.
		/// </summary>
		private KeyedList voices;

		internal KeyedList Voices {
			get { return voices; }
			set { voices = value; }
		}

		/// <summary>
		/// Stays at MinValue unless the batch had revoked voices. VoiceManager copies it only when
		/// it is above MinValue.
		/// </summary>
		internal DateTime revokedLastModified = DateTime.MinValue;
		public DateTime RevokedLastModified {
			get { return revokedLastModified; }
		}
		
		/// <summary>
		/// Stays at MinValue unless the batch had modified voices. VoiceManager reads it the same
		/// way as the revoked date.
		/// </summary>
		internal DateTime modifiedLastModified = DateTime.MinValue;
		public DateTime ModifiedLastModified {
			get { return modifiedLastModified; }
		}

		internal void UpdateVoices(DownloadBatch downloadBatch, SuperUserRelationships userRelationships, int userId) {
			Managers.VoiceManager.LogDetailed("Update voices started");

            Log.logEvent("Voice Manager Grind -Update Voices-:: Remove voice for revoked worktypes.");
            // remove withdrawn worktypes
            ArrayList removedVoices = RemoveVoices(downloadBatch.RevokedVoiceWorktypes);
            Managers.VoiceManager.LogDetailed("Removed " + removedVoices.Count + " voices from " + downloadBatch.RevokedVoiceWorktypes.Length + " revoked worktypes");

            Log.logEvent("Voice Manager Grind -Update Voices-:: Add voice for new worktypes.");
            // add new worktypes
            int addOrUpdateCount = AddOrUpdateVoices(downloadBatch.NewWorktypesVoices);
            Managers.VoiceManager.LogDetailed("Added or updated " + addOrUpdateCount + " voices for new worktypes");

            Log.logEvent("Voice Manager Grind -Update Voices-:: Remove revoked voices.");
            // remove revoked voices
            if (downloadBatch.RevokedVoices.Count > 0) {
				// Both calls are guarded by the non-empty check because
				// RememberGreatestRevokedLastModified throws on an empty list.
				RemoveVoices(downloadBatch.RevokedVoices);
				RememberGreatestRevokedLastModified(downloadBatch.RevokedVoices);
			}

            Log.logEvent("Voice Manager Grind -Update Voices-:: Add new voices since lastmodified and update existing.");
            // add and update voices
            int modifiedCount = AddOrUpdateVoices(downloadBatch.ModifiedVoices);

            Log.logEvent("Voice Manager Grind -Update Voices-:: Remove completed.");
            // remove completed voices
            KeyedList completedVoices = GetCompletedVoices();
			// Runs after both merges, so the completion check sees the voice data that was just
			// copied in.
			RemoveVoices(completedVoices);

            Log.logEvent("Voice Manager Grind -Update Voices-:: Remember the greatest last modified date.");
            // Same guard as for revoked voices, since the remember method throws on an empty list.
            // Voices added for new worktypes do not take part in this date.
            if (downloadBatch.ModifiedVoices.Count > 0)
                // remember greatest modified last modified
                RememberGreatestModifiedLastModified(downloadBatch.ModifiedVoices);

            // Every voice still in the list, whether old or newly added, gets the current user id
            // and relationships.
            Log.logEvent("Voice Manager Grind -Update Voices-:: Links voices to relationships.");
            // link voices to relationships
            LinkVoicesToRelationships(userRelationships, userId);

			Managers.VoiceManager.LogDetailed("Update voices completed");
		}
		
		/// <summary>
		/// Skips null entries and voices whose lastModifiedDate is null or empty. It parses each
		/// remaining date with DateUtil.ParseOracleDate and stores whatever DateUtil.MostRecent
		/// returns for them.
		/// </summary>
		internal void RememberGreatestModifiedLastModified(KeyedList voices) {
			if (voices == null) throw new ApplicationException("Voices KeyedList cannot be null.");
			if (voices.Count == 0) throw new ApplicationException("Voices KeyedList must contain at least on member.");

			ArrayList dateStrings = new ArrayList();
			foreach (SuperVoice superVoice in voices)
				if (superVoice!=null)
					if (superVoice.voice.lastModifiedDate!= null && superVoice.voice.lastModifiedDate != "")
						dateStrings.Add(DateUtil.ParseOracleDate(superVoice.voice.lastModifiedDate));

			modifiedLastModified = DateUtil.MostRecent(dateStrings);
		}

		/// <summary>
		/// Unlike the modified version, only a null lastRevokedDate is skipped here, so an empty
		/// string still goes to the parser.
		/// </summary>
		internal void RememberGreatestRevokedLastModified(KeyedList voices) {
			if (voices == null) throw new ApplicationException("Voices KeyedList cannot be null.");
			if (voices.Count == 0) throw new ApplicationException("Voices KeyedList must contain at least on member.");

			ArrayList dateStrings = new ArrayList();
			foreach (SuperVoice superVoice in voices)
				if (superVoice != null)
					if (superVoice.voice.lastRevokedDate != null)
						dateStrings.Add(DateUtil.ParseOracleDate(superVoice.voice.lastRevokedDate));

			revokedLastModified = DateUtil.MostRecent(dateStrings);
		}
	
		/// <exception cref="System.ApplicationException">Thrown when voiceWorktypes is null.</exception>
		internal ArrayList RemoveVoices(VoiceWorktype[] voiceWorktypes) {
			// Worktype ids are put into a Hashtable for lookup. Hashtable.Add throws
			// ArgumentException if the same worktype id appears twice in the array.
			Hashtable worktypes = new Hashtable();
			foreach(VoiceWorktype voiceWorktype in voiceWorktypes)
				worktypes.Add(voiceWorktype.id, voiceWorktype);
			
			// Matches are gathered first and removed in a second loop, so the list is never
			// changed while its Values are being enumerated.
			ArrayList voicesToRemove = new ArrayList();
			ICollection enumVoices = voices.Values;
			foreach (SuperVoice superVoice in enumVoices) {
				if (worktypes.ContainsKey(superVoice.voice.worktype.id))
					voicesToRemove.Add(superVoice);
			}

			foreach (SuperVoice removedVoice in voicesToRemove) {
				voices.Remove(removedVoice.VoiceId);
				removedVoice.OnDeleted(EventArgs.Empty);
			}

			// Returns the removed SuperVoice objects, whereas the KeyedList overload returns their
			// ids.
			return voicesToRemove;
		}

		/// <exception cref="System.ApplicationException">Thrown when revokedVoices is null.</exception>
		internal ArrayList RemoveVoices(KeyedList voicesToRemove) {
            // Walks the list passed in, not voices, so removing from voices inside the loop does
            // not disturb the enumeration. Ids missing from voices are only logged and are not
            // counted.
            Managers.VoiceManager.LogDetailed("Removing voices");
            ArrayList removedVoices = new ArrayList();
			int removed = 0;

			foreach (SuperVoice superVoice in voicesToRemove)
				if (voices.Contains(superVoice.VoiceId)) {
					voices.Remove(superVoice.VoiceId);
                    Managers.VoiceManager.LogDetailed(superVoice.VoiceId + " removed");
                    removedVoices.Add(superVoice.VoiceId);
					removed++;
					// OnDeleted is raised after the voice has left the list, so handlers no longer
					// find it there.
					superVoice.OnDeleted(EventArgs.Empty);
				}
                else Managers.VoiceManager.LogDetailed(superVoice.VoiceId + " not removed");

            Managers.VoiceManager.LogDetailed("Removed " + removed + " voices");
            return removedVoices;
		}

		/// <exception cref="System.ApplicationException">Thrown when modifiedVoices is null.</exception>
		internal int AddOrUpdateVoices(KeyedList newVoices) {
			// Returns 0 and changes nothing when no list has been assigned.
			if (Voices == null) return 0;
			int added = 0;
			int updated = 0;

			foreach (SuperVoice superVoice in newVoices)
				if (!voices.Contains(superVoice.VoiceId)) {
					Voices.Add(superVoice.VoiceId, superVoice);
                    Managers.VoiceManager.LogDetailed("Added " + superVoice.VoiceId);
                    added++;
				} else {
					SuperVoice existingSuperVoice = (SuperVoice)voices[superVoice.VoiceId];
                        Managers.VoiceManager.LogDetailed("Updated " + superVoice.VoiceId 
                            + " - " +  existingSuperVoice.voice.status
                            + " -> " +  superVoice.voice.status
                            + " lastModified: " + superVoice.voice.lastModifiedDate);
						
					existingSuperVoice.voice = superVoice.voice;
					existingSuperVoice.OnChanged(EventArgs.Empty);
					updated++;
				}

            Managers.VoiceManager.LogDetailed("AddOrUpdate added " + added + " and updated " + updated);
            return added + updated;
		}

		internal KeyedList GetCompletedVoices() {
            Managers.VoiceManager.LogDetailed("Determining Completed voices");
            // Collects Completed voices into a new list without changing voices. UpdateVoices then
            // hands that list to RemoveVoices.
            KeyedList completedVoices = new KeyedList();
			ICollection enumVoices = voices.Values;
			foreach (SuperVoice superVoice in enumVoices)
				if (superVoice.Status == SuperVoice.Statuses.Completed) {
                    Managers.VoiceManager.LogDetailed(superVoice.VoiceId + " - completed");
                    completedVoices.Add(superVoice.VoiceId, superVoice);
                }
                else Managers.VoiceManager.LogDetailed(superVoice.VoiceId + " - not completed");

            Managers.VoiceManager.LogDetailed("Found " + completedVoices.Count + " completed voices");
            return completedVoices;
		}

		internal void LinkVoicesToRelationships(SuperUserRelationships userRelationships, int userId) {
			foreach (SuperVoice superVoice in voices.Values) {
				superVoice.userId = userId;
				superVoice.userRelationships = userRelationships;
			}
		}
	}
}
