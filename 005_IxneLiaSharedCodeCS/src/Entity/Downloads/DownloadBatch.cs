/*
 * Holds everything one download pass collected. A new batch starts with zero counts, empty lists
 * and zero-length arrays. AsynchRequestHandlerDownload writes the internal fields directly, while
 * outside code reads them through the properties, of which only the counts have setters. Add
 * merges worktype lists by id, and Subtract takes the set difference by id.
 * CalculateGrantedAndRevokedVoiceWorktypes applies Subtract in both directions.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.PreferredTypistGroups;

namespace IxneLia.SharedCodeCS.Entity.Downloads
{
	#region class DownloadBatch

	public class DownloadBatch
	{
		#region Properties and Accessors

		public int VoiceCount
		{
			get { return voiceCount; }
			set { voiceCount = value; }
		}

		public int QAReportCount
		{
			get { return qAReportCount; }
			set { qAReportCount = value; }
		}

		public int QaManagementReportCount
		{
			get { return qaManagementReportCount; }
			set { qaManagementReportCount = value; }
		}

		public int RejectedReportCount
		{
			get { return rejectedReportCount; }
			set { rejectedReportCount = value; }
		}

		public int NewWorlTypeVoicesCount
		{
			get { return newWorlTypeVoicesCount; }
			set { newWorlTypeVoicesCount = value; }
		}

		public KeyedList ModifiedVoices
		{
			get { return modifiedVoices; }
		}

		public KeyedList NewWorktypesVoices
		{
			get { return newWorktypesVoices; }
		}

		public KeyedList RejectedReports
		{
			get { return rejectedReports; }
		}

		public KeyedList QAReports
		{
			get { return qAReports; }
		}

		public KeyedList QAManagementReports
		{
			get { return qAManagementReports; }
		}

		public KeyedList RevokedVoices
		{
			get { return revokedVoices; }
		}

		public UserRelationships UserRelationships
		{
			get { return userRelationships; }
		}

		public PreferredRule[] PreferredRules
		{
			get { return preferredRules; }
		}

		public VoiceWorktype[] GrantedVoiceWorktypes
		{
			get { return grantedVoiceWorktypes; }
		}

		public VoiceWorktype[] RevokedVoiceWorktypes
		{
			get { return revokedVoiceWorktypes; }
		}

		public ArrayList Announcements
		{
			get { return announcements; }
		}

		#endregion

		private int voiceCount = 0;
		private int qAReportCount = 0;
		private int qaManagementReportCount = 0;
		private int rejectedReportCount = 0;
		private int newWorlTypeVoicesCount = 0;

		internal KeyedList modifiedVoices = new KeyedList();
		internal KeyedList newWorktypesVoices = new KeyedList();
		internal KeyedList rejectedReports = new KeyedList();
		internal KeyedList qAReports = new KeyedList();
		internal KeyedList qAManagementReports = new KeyedList();
		internal KeyedList revokedVoices = new KeyedList();
		internal UserRelationships userRelationships = new UserRelationships();

		internal PreferredRule[] preferredRules = new PreferredRule[0];
		internal VoiceWorktype[] grantedVoiceWorktypes = new VoiceWorktype[0];
		internal VoiceWorktype[] revokedVoiceWorktypes = new VoiceWorktype[0];
		internal ArrayList announcements = new ArrayList();

		/// <summary>
		/// Both arrays must be non-null, since Subtract throws ApplicationException otherwise.
		/// </summary>
		internal void CalculateGrantedAndRevokedVoiceWorktypes(VoiceWorktype[] currentWorktypes, VoiceWorktype[] newWorktypes)
		{
			grantedVoiceWorktypes = Subtract(newWorktypes, currentWorktypes);
			revokedVoiceWorktypes = Subtract(currentWorktypes, newWorktypes);
		}

		/// <summary>
		/// Keeps the first worktype seen for each id, so an entry in listOne wins over one with the
		/// same id in listTwo or listThree; a null list throws in its foreach.
		/// </summary>
		internal VoiceWorktype[] Add(VoiceWorktype[] listOne, VoiceWorktype[] listTwo, VoiceWorktype[] listThree)
		{
			KeyedList worktypes = new KeyedList();
			foreach (VoiceWorktype vw in listOne)
				if (!worktypes.Contains(vw.id))
					worktypes.Add(vw.id, vw);
			foreach (VoiceWorktype vw in listTwo)
				if (!worktypes.Contains(vw.id))
					worktypes.Add(vw.id, vw);
			foreach (VoiceWorktype vw in listThree)
				if (!worktypes.Contains(vw.id))
					worktypes.Add(vw.id, vw);
			return (VoiceWorktype[])worktypes.GetArrayList().ToArray(typeof(VoiceWorktype));
		}

		/// <summary>
		/// Example: minuend {A,B,B'} (B' sharing B's id) minus subtrahend {B} gives {A}; duplicate
		/// ids in the subtrahend make Hashtable.Add throw ArgumentException, while duplicates in
		/// the minuend are all kept.
		/// </summary>
		internal VoiceWorktype[] Subtract(VoiceWorktype[] minuend, VoiceWorktype[] subtrahend)
		{
			if (minuend == null || subtrahend == null)
				throw new ApplicationException("Each parameter must not be null.");
			ArrayList result = new ArrayList();
			Hashtable subtrahendHashtable = new Hashtable();
			foreach (VoiceWorktype vw in subtrahend)
				subtrahendHashtable.Add(vw.id, vw);
			foreach (VoiceWorktype vw in minuend)
				if (!subtrahendHashtable.ContainsKey(vw.id))
					result.Add(vw);
			// Copies the ArrayList into a typed array in minuend order.
			VoiceWorktype[] resultArray = new VoiceWorktype[result.Count];
			int i = 0;
			foreach (VoiceWorktype vw in result)
			{
				resultArray[i] = vw;
				i++;
			}
			return resultArray;
		}
	}
	#endregion

}
