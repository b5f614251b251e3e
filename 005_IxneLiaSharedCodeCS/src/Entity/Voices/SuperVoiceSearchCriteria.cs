/*
 * Renders a VoiceSearchCriteria as a readable summary of the form "Label: value; " for each
 * criterion in use, skipping unset ones and trimming the final separator. AppendText does every
 * append and IsEmpty guards the date ranges. ToString walks the text fields, the date ranges, the
 * status and priority flags, and then the remaining boolean flags, in a fixed order.
 */
using System;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// A wrapper class for VoiceSearchCriteria
	/// <para>API Documentation can be found in DataDictionary.doc published along with WebService</para>
	/// </summary>
	public class SuperVoiceSearchCriteria
	{
		public VoiceSearchCriteria VoiceSearchCriteria {get{return _voiceSearchCriteria;}}
		private VoiceSearchCriteria _voiceSearchCriteria=null;
		 
		public SuperVoiceSearchCriteria(VoiceSearchCriteria vsc)
		{
			_voiceSearchCriteria = vsc;
		}

		/// <summary>
		/// Returns appendTo unchanged when fieldValue is null or empty. Otherwise it adds the
		/// label, the value and a "; " separator, so ("", "MRN", "123") gives "MRN: 123; ".
		/// </summary>
		public string AppendText(string appendTo, string fieldName, string fieldValue)
		{
			if (fieldValue != null) 
			{               
				if (fieldValue != "") 
					appendTo = appendTo + fieldName+": " + fieldValue + "; ";
			}
			
			return appendTo;
		}

		public bool IsEmpty(string text)
		{			
			return text == null || text == "";
		}

		/// <summary>
		/// Provides ToString Override for SuperVoiceSearchCriteria
		/// </summary>
		/// <returns>string</returns>
		public override string ToString()
		{
			string toString = "";
			toString = AppendText(toString, "Voice Id", _voiceSearchCriteria.voiceId);
			toString = AppendText(toString, "External Voice Id", _voiceSearchCriteria.externalVoiceId);
			toString = AppendText(toString, "Transcription Id", _voiceSearchCriteria.transcriptionId);
			toString = AppendText(toString, "Trans Account", _voiceSearchCriteria.transAccount);
			toString = AppendText(toString, "MRN", _voiceSearchCriteria.mrn);
			toString = AppendText(toString, "Worktype", _voiceSearchCriteria.voiceWorktype);
			toString = AppendText(toString, "Physician Lastname", _voiceSearchCriteria.physicianLastName);
			toString = AppendText(toString, "MT LastName", _voiceSearchCriteria.transcriptionistLastName);

			// A date range is listed only when both ends are set; a range with only one end filled
			// in is left out entirely.
			if (! IsEmpty(_voiceSearchCriteria.receivedDateFrom)
				&& ! IsEmpty(_voiceSearchCriteria.receivedDateTo))
			{
				toString = AppendText( toString
					, "Received Date"
					, _voiceSearchCriteria.receivedDateFrom+" - "+ _voiceSearchCriteria.receivedDateTo);
			}    
            
			if (! IsEmpty(_voiceSearchCriteria.externalCreationDateFrom)
				&& ! IsEmpty(_voiceSearchCriteria.externalCreationDateTo))
			{
				toString = AppendText(
					toString
					, "Creation Date"
					, _voiceSearchCriteria.externalCreationDateFrom+" - "+ _voiceSearchCriteria.externalCreationDateTo);
			}

			string foreachString = "";
			if (_voiceSearchCriteria.searchAvailable)
			{
				foreachString += "Available, ";
			}

			if (_voiceSearchCriteria.searchSuspended)
			{
				foreachString += "Suspended, ";
			}

			if (_voiceSearchCriteria.searchInProgress)
			{
				foreachString += "In Progress, ";
			}
                
			if (_voiceSearchCriteria.searchReserved)
			{
				foreachString += "Reserved, ";
			}

			// Each set flag adds its label followed by ", ", and Substring drops the last two
			// characters, so Available and Reserved give "Status: Available, Reserved; ".
			if (foreachString != "")
			{
				toString = AppendText(
					toString
					, "Status"
					, foreachString.Substring(0, foreachString.Length-2));                
			}
            
		    // The same buffer is reused for the priority list, so it is cleared here to keep the
		    // status labels out of it.
		    foreachString = "";

			if (_voiceSearchCriteria.searchHighPriority)
			{
				foreachString += "High, ";
			}

			if (_voiceSearchCriteria.searchNormalPriority)
			{
				foreachString += "Normal, ";
			}
			if (foreachString != "")
			{
				toString = AppendText(
					toString
					, "Priority"
					, foreachString.Substring(0, foreachString.Length-2));                
			}

			// These flags are appended only when true, so their value always reads "True".
			if (_voiceSearchCriteria.findIncompletedJobs)
			{
				toString = AppendText(
					toString
					, "Incompleted Voice Files"
					, _voiceSearchCriteria.findIncompletedJobs.ToString());                     
			}

			if (_voiceSearchCriteria.findJobsWithNotes)
			{
				toString = AppendText(
					toString
					, "Voices With Notes"
					, _voiceSearchCriteria.findJobsWithNotes.ToString());                     
			}

			if (_voiceSearchCriteria.searchCompleted)
			{
				toString = AppendText(
					toString
					, "Completed Status"
					, _voiceSearchCriteria.searchCompleted.ToString());                     
			}
			// Removes the trailing "; " left by the last AppendText. With no criteria set, the
			// result is an empty string.
			if (toString.EndsWith("; "))
			{
				toString = toString.Substring(0, toString.Length-2);
			}
			
			return toString;
		}
	}
}
