using System;

using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// Used in the voiceManager to search for voices that will
	/// be displayed on the voice view list.
	/// </summary>
	public class LocalPoolSearcher
	{
		// ********** Private fields **********
		private KeyedList voicePool;

		// ********** Public Properties **********
		/// <summary>
		/// The voice pool building block that we'll search in.
		/// </summary>
		public KeyedList VoicePool
		{
			get {return voicePool;}
			set {voicePool = value;}
		}

		// ********** Private Methods **********
		private bool StringEmpty(string text)
		{
			// Null and "" both count as not given for every criterion below.
			return ((text == null) || (text == ""));
		}


		private string NullToEmpty(string text)
		{
			if (text == null) text = "";
			return text;
		}

		// ********** Public Methods **********
		/// <summary>
		/// Search for voices based upon performing a filter on the
		/// local voice pool using the specified voice search criteria.
		/// </summary>
		/// <param name="vsc"></param>
		/// <returns></returns>
		public KeyedList SearchVoices(VoiceSearchCriteria vsc)
		{
			KeyedList results = new KeyedList();

			// depending upon the specified filter fields, these bools will be set.
			bool searchByVoiceId = false;
			bool searchByExternalVoiceId = false;
			bool searchByTranscriptionID = false;
			bool searchByDateReceivedRange = false;

			// The pool must be set through VoicePool before searching.
			if (voicePool == null) throw new ApplicationException("voicePool is not initialized.");

			// A completed search is not performed against the local list.
			if (vsc.searchCompleted)
			{
				throw new ApplicationException("This method does not support a voice completed search.");
			}

			// was a voice iD specified in the search criteria?
			if (!StringEmpty(vsc.voiceId))
			{
				searchByVoiceId = true;
			}

			// was an external voice id specified in the search criteria?
			if (!StringEmpty(vsc.externalVoiceId))
			{
				searchByExternalVoiceId = true;
			}

			// was a transcription iD specified?
			if (!StringEmpty(vsc.transcriptionId))
			{
				searchByTranscriptionID = true;
			}

			// was a date range specified by creation date or by external creation date?
			if ( (!StringEmpty(vsc.receivedDateFrom) && !StringEmpty(vsc.receivedDateTo)) ||
				(!StringEmpty(vsc.externalCreationDateFrom) && !StringEmpty(vsc.externalCreationDateTo)) )
			{
				searchByDateReceivedRange = true;
			}

			// Check for invalid search criteria
			if ( (!StringEmpty(vsc.receivedDateFrom) && StringEmpty(vsc.receivedDateTo)) ||
				(StringEmpty(vsc.receivedDateFrom) && !StringEmpty(vsc.receivedDateTo)) )
			{
				throw new ApplicationException("Invalid search criteria detected: When performing a received date search, both dates must be filled out.");
			}


			// ***** Search by Voice Id *****
			if (searchByVoiceId)
			{
				// make sure that other search filters were not specified.  If they are specified, that's
				// invalid because they are ignored.  
				if (searchByExternalVoiceId || searchByDateReceivedRange || searchByTranscriptionID)
					throw new ApplicationException("Invalid search criteria specified.");

				// See if the voice exists in our pool
				if (voicePool.Contains(vsc.voiceId))
				{
					// Grab the voice from the pool, and add it to our results set
					SuperVoice sv = (SuperVoice) voicePool[vsc.voiceId];
					results.Add(sv.VoiceId, sv);
				}
			}

			// ***** Search by External Voice Id *****
			else if (searchByExternalVoiceId)
			{
				// make sure that other search filters were not specified.  If they are specified, that's
				// invalid because they are ignored.  
				if (searchByVoiceId || searchByDateReceivedRange || searchByTranscriptionID)
					throw new ApplicationException("Invalid search criteria specified.");

				// search for our voice
				foreach (SuperVoice sv in voicePool)
				{
					// did we find the voice we're searching for?
					if (sv.voice.extJobId == vsc.externalVoiceId)
					{
						// add the voice to our results
						results.Add(sv.VoiceId, sv);
					}
				}
			}

			// ***** Search by Transcription Id *****
			else if (searchByTranscriptionID)
			{
				// make sure that other search filters were not specified.  If they are specified, that's
				// invalid because they are ignored.  
				if (searchByVoiceId || searchByExternalVoiceId || searchByDateReceivedRange)
					throw new ApplicationException("Invalid search criteria specified.");

				// search for our voice
				foreach (SuperVoice sv in voicePool)
				{
					// did we find the voice we're searching for?
					if (sv.voice.transId == vsc.transcriptionId)
					{
						// add the voice to our results
						results.Add(sv.VoiceId, sv);
					}
				}
			}

			// ***** Search by complex search criteria *****
			else if (searchByDateReceivedRange)
			{
				// make sure that other search filters were not specified.  If they are specified, that's
				// invalid because they are ignored.  
				if (searchByVoiceId || searchByExternalVoiceId || searchByTranscriptionID)
					throw new ApplicationException("Invalid search criteria specified.");

				// Check for invalid search criteria
				if ( (!StringEmpty(vsc.receivedDateFrom) && StringEmpty(vsc.receivedDateTo)) ||
					(StringEmpty(vsc.receivedDateFrom) && !StringEmpty(vsc.receivedDateTo)) )
				{
					throw new ApplicationException("When performing a received date search, both dates must be specified.");
				}
				// When only external creation dates are given, both received dates stay MinValue,
				// which the filter below treats as no limit.
				DateTime receivedDateFrom, receivedDateTo;
				if((!StringEmpty(vsc.receivedDateFrom)) && (!StringEmpty(vsc.receivedDateTo)))
				{
					receivedDateFrom = DateUtil.ParseOracleDate(vsc.receivedDateFrom);
					receivedDateTo = DateUtil.ParseOracleDate(vsc.receivedDateTo);
				}
				else
				{
					receivedDateFrom =  DateTime.MinValue;
					receivedDateTo =  DateTime.MinValue;
				}
				// The limit is 32 days, not a calendar month; e.g. 1 Jan to 2 Feb is 32 days and
				// passes, 1 Jan to 3 Feb fails. A To before From gives a negative span and is not
				// rejected.
				if (receivedDateTo.Subtract(receivedDateFrom).TotalDays > 32) 
				{
					throw new ApplicationException("Received date criteria can not span more than 1 month.");
				}
				
				// Check for invalid search criteria
				if (
					(!StringEmpty(vsc.externalCreationDateFrom) && StringEmpty(vsc.externalCreationDateTo)) ||
					(StringEmpty(vsc.externalCreationDateFrom) && !StringEmpty(vsc.externalCreationDateTo)))
				{
					throw new ApplicationException("When performing an external creation date search, both external creation dates must be specified.");
				}

				DateTime extCreationDateFrom, extCreationDateTo;
				if((!StringEmpty(vsc.externalCreationDateFrom)) && (!StringEmpty(vsc.externalCreationDateTo)))
				{
					extCreationDateFrom = DateUtil.ParseOracleDate(vsc.externalCreationDateFrom);
					extCreationDateTo = DateUtil.ParseOracleDate(vsc.externalCreationDateTo);
				}
				else
				{
					extCreationDateFrom = DateTime.MinValue;
					extCreationDateTo = DateTime.MinValue;
				}
				if (extCreationDateTo.Subtract(extCreationDateFrom).TotalDays > 32) 
				{
					throw new ApplicationException("Creation date criteria can not span more than 1 month.");
				}

				// Every status flag false would match no voice, so it is rejected rather than
				// returning empty.
				if (!vsc.findIncompletedJobs && !vsc.searchAvailable && !vsc.searchInProgress && 
					!vsc.searchReserved && !vsc.searchSuspended)
				{
					throw new ApplicationException("At least one status must be specified in search criteria.");
				}

				if (!vsc.searchHighPriority && !vsc.searchNormalPriority)
				{
					throw new ApplicationException("Search criteria must contain a high or normal priority setting.");
				}

				// ********** Now, perform the search **********
				foreach (SuperVoice sv in voicePool)
				{
					// is the creation date not within the specified search criteria?
					if ((DateUtil.ParseOracleDateOnly(sv.voice.creationDate).CompareTo(receivedDateFrom) < 0 ||
						DateUtil.ParseOracleDateOnly(sv.voice.creationDate).CompareTo(receivedDateTo) > 0) &&
						!(receivedDateFrom == DateTime.MinValue && receivedDateTo == DateTime.MinValue))
						continue;


					// Is the external creation date not within the specified search criteria?
					DateTime extCreationDate = DateTime.MinValue;
					// A voice with no external creation date compares as MinValue, so it is
					// dropped whenever an external range is set.
					if (!StringEmpty(sv.voice.extCreationDate))
					{
						extCreationDate = DateUtil.ParseOracleDateOnly(sv.voice.extCreationDate);
					}
					if ((extCreationDate.CompareTo(extCreationDateFrom) < 0  ||
						extCreationDate.CompareTo(extCreationDateTo) > 0) &&
						!(extCreationDateFrom == DateTime.MinValue && extCreationDateTo == DateTime.MinValue))
						continue;

					// Does the voice status not match the specified search criteria?
					if (!((vsc.searchAvailable && sv.Status == SuperVoice.Statuses.Available) ||
						(vsc.searchInProgress && sv.Status == SuperVoice.Statuses.InProgress) ||
						(vsc.searchReserved && sv.Status == SuperVoice.Statuses.Reserved) ||
						(vsc.searchSuspended && sv.Status == SuperVoice.Statuses.Suspended) ||
						(vsc.findIncompletedJobs && sv.Status == SuperVoice.Statuses.Incomplete)))
						continue;


					// Does the MRN voice field not match the specified search criteria?
					string voiceMrn = NullToEmpty(sv.voice.mrn);
					// MRN, physician and transcriptionist names match by case-sensitive prefix;
					// trans account and worktype must match exactly.
					if (!(StringEmpty(vsc.mrn) || (voiceMrn.StartsWith(NullToEmpty(vsc.mrn)))))
						continue;


					// Does the dictating physician not match the specified search criteria?
					string voiceDictatingLastName = "";
					if (sv.voice.dictatingPhysician != null) voiceDictatingLastName = NullToEmpty(sv.voice.dictatingPhysician.lastName);
					if (!(StringEmpty(vsc.physicianLastName) || (voiceDictatingLastName.StartsWith(NullToEmpty(vsc.physicianLastName)))))
						continue;


					// Does the trans account not match the specified search criteria?
					if (!(StringEmpty(vsc.transAccount)) && 
						!(NullToEmpty(sv.voice.transAccount) == NullToEmpty(vsc.transAccount)))
						continue;


					// Does the transcriptionist not match the specified search criteria?
					string voiceTranscriptionistLastName = "";
					if (sv.voice.transcriptionist != null) voiceTranscriptionistLastName = NullToEmpty(sv.voice.transcriptionist.lastName);
					if (!(StringEmpty(vsc.transcriptionistLastName) || (voiceTranscriptionistLastName.StartsWith(NullToEmpty(vsc.transcriptionistLastName)))))
						continue;


					// Does the voice worktype not match the specified search criteria?
					string voiceWorktypeId = "";
					if (sv.voice.worktype != null) voiceWorktypeId = NullToEmpty(sv.voice.worktype.id);
					if (!(StringEmpty(vsc.voiceWorktype) || (voiceWorktypeId == NullToEmpty(vsc.voiceWorktype))))
						continue;

					// Does the voice priority not match the specified search criteria?
					if (!((vsc.searchHighPriority && sv.Priority == SuperVoice.Priorities.High) ||
						  (vsc.searchNormalPriority && sv.Priority == SuperVoice.Priorities.Normal)))
						continue;

					// Do the voice notes not match the specified search criteria?
					if (vsc.findJobsWithNotes && sv.voice.noteCount <= 0)
						continue;

					// Wow, we made it through all the filters.  This voice matches the specified
					// search criteria, so add it to our results.
					results.Add(sv.VoiceId, sv);
				}
			}

			// ***** No search criteria specified *****
			else
			{
				// Reached only when no id and no complete date range were given.
				throw new ApplicationException("No search criteria was specified.");
			}

			return results;
		}
	}
}
