/*
 * Sorts voice request statuses into success, warning and failure lists and answers whether any
 * warnings or failures exist.
 */
using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	public class VoiceRequestStatusUtil
	{
		private VoiceRequestStatus[] _requestStatusList;
		public ArrayList Sucess;
		public ArrayList Failure;
		public ArrayList Warning;

		public VoiceRequestStatusUtil()
		{
			Init();
		}

		public VoiceRequestStatusUtil(VoiceRequestStatus[] requestStatusList)
		{
			Init();
			_requestStatusList = requestStatusList;
			PopulateArrays();
		}

		/// <summary>
		/// Sorts the same way as PopulateArrays, but the list itself is not stored. A status
		/// matching none of the three constants lands in no list.
		/// </summary>
		public VoiceRequestStatusUtil(ArrayList requestStatusList)
		{
			Init();
			foreach (VoiceRequestStatus vrs in requestStatusList)
			{
				if (vrs.status == vrs.SUCCESS) Sucess.Add(vrs);
				if (vrs.status == vrs.WARNING) Warning.Add(vrs);
				if (vrs.status == vrs.FAILURE) Failure.Add(vrs);
			}
		}

		private void Init()
		{
			Sucess = new ArrayList();
			Warning = new ArrayList();
			Failure = new ArrayList();
		}

		/// <summary>
		/// Setting this stores the array but does not re-sort; the three lists keep what the
		/// constructors put there.
		/// </summary>
		public VoiceRequestStatus[] RequestStatusList
		{
			set
			{
				_requestStatusList = value;
			}
		}

		private void PopulateArrays()
		{
			foreach (VoiceRequestStatus vrs in _requestStatusList)
			{
				if (vrs.status == vrs.SUCCESS) Sucess.Add(vrs);
				if (vrs.status == vrs.WARNING) Warning.Add(vrs);
				if (vrs.status == vrs.FAILURE) Failure.Add(vrs);
			}
		}

		public Boolean HasWarnings()
		{
			return Warning.Count > 0;
		}

		public Boolean HasErrors()
		{
			// An empty input gives false here and in HasWarnings.
			return Failure.Count > 0;
		}
	}
}
