namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
	using System;
	using IxneLia.SharedCodeCS.Util;
	using IxneLia.SharedCodeCS.EventExtensions;
	using IxneLia.SharedCodeCS.WebService;
	using IxneLia.SharedCodeCS.Managers;

	/// <summary>
	/// The TransAccountSettings class provides the settings of a transcription account.
	/// </summary>
	public class TransAccountSettings : LazyLoadedList
	{
        #region Field-related preferences (visibility, default values, etc.)

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.VoiceId field.
		/// </summary>
		public const string FieldVisibilityCreateReportVoiceId = "FieldVisibility.CreateReport.VoiceId";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.OrderId field.
		/// </summary>
		public const string FieldVisibilityCreateReportOrderId = "FieldVisibility.CreateReport.OrderId";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.MRN field.
		/// </summary>
		public const string FieldVisibilityCreateReportMRN = "FieldVisibility.CreateReport.MRN";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.DateOfService field.
		/// </summary>
		public const string FieldVisibilityCreateReportDateOfService = "FieldVisibility.CreateReport.DateOfService";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.Worktype field.
		/// </summary>
		public const string FieldVisibilityCreateReportWorktype = "FieldVisibility.CreateReport.Worktype";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.DictPhysician field.
		/// </summary>
		public const string FieldVisibilityCreateReportDictPhysician = "FieldVisibility.CreateReport.DictPhysician";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.RoutingSlip field.
		/// </summary>
		public const string FieldVisibilityCreateReportRoutingSlip = "FieldVisibility.CreateReport.RoutingSlip";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.Tag field.
		/// </summary>
		public const string FieldVisibilityCreateReportTag = "FieldVisibility.CreateReport.Tag";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.Template field.
		/// </summary>
		public const string FieldVisibilityCreateReportTemplate = "FieldVisibility.CreateReport.Template";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreateReport.AdditionalOrders field.
		/// </summary>
		public const string FieldVisibilityCreateReportAdditionalOrders = "FieldVisibility.CreateReport.AdditionalOrders";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.MRN field.
		/// </summary>
		public const string FieldVisibilityCreatePatientMrn = "FieldVisibility.CreatePatient.MRN";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.Lastname field.
		/// </summary>
		public const string FieldVisibilityCreatePatientLastname = "FieldVisibility.CreatePatient.Lastname";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.Firstname field.
		/// </summary>
		public const string FieldVisibilityCreatePatientFirstname = "FieldVisibility.CreatePatient.Firstname";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.Middlename field.
		/// </summary>
		public const string FieldVisibilityCreatePatientMiddlename = "FieldVisibility.CreatePatient.Middlename";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.DOB field.
		/// </summary>
		public const string FieldVisibilityCreatePatientDOB = "FieldVisibility.CreatePatient.DOB";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.SSN field.
		/// </summary>
		public const string FieldVisibilityCreatePatientSSN = "FieldVisibility.CreatePatient.SSN";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.Gender field.
		/// </summary>
		public const string FieldVisibilityCreatePatientGender = "FieldVisibility.CreatePatient.Gender";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.MothersMaidenName field.
		/// </summary>
		public const string FieldVisibilityCreatePatientMothersMaidenName = "FieldVisibility.CreatePatient.MothersMaidenName";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.Nationality field.
		/// </summary>
		public const string FieldVisibilityCreatePatientNationality = "FieldVisibility.CreatePatient.Nationality";

		/// <summary>
		/// MD valviRel will not display a FieldVisibility.CreatePatient.Religion field.
		/// </summary>
		public const string FieldVisibilityCreatePatientReligion = "FieldVisibility.CreatePatient.Religion";
		
		/// <summary>
		/// MD valviRel will not display the sign button on the Create Report button bar
		/// and the transcriptionist will not be able to sign reports from MD valviRel.
		/// </summary>
		public const string FieldVisibilityCreateReportSigning = "FieldVisibility.CreateReport.Signing";

		/// <summary>
		/// Limits the range of physicians requested from transact. If this setting is not found
		/// on transact, the default value is used: 1,000.
		/// </summary>
		public const string DataSetMaxResultsDictatingPhysicians = "DataSet.MaxResults.DictatingPhysicians";
		
		/// <summary>
		/// MD valviRel will not display the new button for routing slip manager.
		/// </summary>
		public const string FieldVisibilitySelectRoutingslipsbttnNew = "FieldVisibility.SelectRoutingslips.bttnNew";
		
		/// <summary>
		/// MD valviRel will not display the order fom lookup order ex on the order.
		/// </summary>
		public const string ScreenVisibilityOrderFormLookupOrderEx = "ScreenVisibility.Order.FormLookupOrderEx";

		/// <summary>
		/// Determines the max number of voice files to play when copiling a voice file into more than 1 voice file.
		/// </summary>
		public const string VoicePlayerCurrentVoiceFileCountScribe = "VoicePlayer.CurrentVoiceFileCount.Scribe";

		public const string NodeVisibilityVoicePool = "NodeVisibility.Voice.Pool";

		#endregion

		/// <summary>
		/// Check for Field Visibility settings.
		/// </summary>
		/// <param name="settingName">Name of the setting</param>
		/// <param name="defaultValue">Value to return if the value is not specified by the remote provider</param>
		/// <returns></returns>
		public FieldVisibility GetSetting(string settingName, FieldVisibility defaultValue)
		{
			// A null remoteList means settings were never loaded or were reset; every overload
			// then falls back to the default.
			if (remoteList != null)
			{
				if (! remoteList.Contains(settingName))
				{
					return defaultValue; 
				}
				else
				{
					// The stored value must be numeric; unlike the int overload, a bad value
					// throws here instead of returning the default.
					return (FieldVisibility)Convert.ToInt32(remoteList[settingName]);
				}
			}
			else
			{
				return defaultValue; // If this TransAccountSettings object is not initialized, return the default.
			}
		}

		/// <summary>
		/// Check for string settings.
		/// </summary>
		/// <param name="settingName">Name of the setting</param>
		/// <param name="defaultValue">Value to return if the value is not specified by the remote provider</param>
		/// <returns></returns>
		public string GetSetting(string settingName, string defaultValue)
		{
			if (remoteList != null)
			{
				if (! remoteList.Contains(settingName))
					return defaultValue; 
				else
					return (string)remoteList[settingName];
			}
			else
			{
				return defaultValue; // If this TransAccountSettings object is not initialized, return the default.
			}
		}

		/// <summary>
		/// Check for boolean settings.
		/// </summary>
		/// <param name="settingName">Name of the setting</param>
		/// <param name="defaultValue">Value to return if the value is not specified by the remote provider</param>
		/// <returns></returns>
		public bool GetSetting(string settingName, bool defaultValue)
		{
			if (remoteList != null)
			{
				if (! remoteList.Contains(settingName))
				{
					return defaultValue; 
				}
				else
				{
					// Only exactly "T" and "F" are recognised; "true", "t" or an empty value give
					// the default.
					string result = (string)remoteList[settingName];
					if (result == "T")
						return true;
					else if (result == "F")
						return false;
					else
						return defaultValue;
				}
			}
			else
			{
				return defaultValue; // If this TransAccountSettings object is not initialized, return the default.
			}
		}

		/// <summary>
		/// Check for integer settings.
		/// </summary>
		/// <param name="settingName">Name of the setting</param>
		/// <param name="defaultValue">Value to return if the value is not specified by the remote provider</param>
		/// <returns></returns>
		public int GetSetting(string settingName, int defaultValue)
		{
			if (remoteList != null)
			{
				if (! remoteList.Contains(settingName))
				{
					return defaultValue; 
				}
				else
				{
					try
					{
						// Any conversion failure, including overflow or a null value, returns the
						// default, so callers cannot tell a bad value from a missing one.
						int result = Convert.ToInt32(remoteList[settingName]);
						return result;
					}
					catch (Exception)
					{
						return defaultValue;
					}
				}
			}
			else
			{
				return defaultValue; // If this TransAccountSettings object is not initialized, return the default.
			}
		}		

		/// <summary>
		/// Pre-populate this object with some dummy defaults.
		/// </summary>
		public void FillMeUp()
		{
			// Replaces any loaded settings. The visibility entries convert to FieldVisibility 0,
			// and "string1", "bool2" and "int1" give one sample value for each of the string, bool
			// and int lookups.
			remoteList = new KeyedList();
			remoteList.Add(FieldVisibilityCreateReportVoiceId,      "0");
			remoteList.Add(FieldVisibilityCreateReportOrderId,      "0");
			remoteList.Add(FieldVisibilityCreateReportDateOfService,"0");
			remoteList.Add(FieldVisibilityCreateReportRoutingSlip,  "0");
			remoteList.Add(FieldVisibilityCreateReportTag,          "0");
			remoteList.Add("string1", "string sample1");
			remoteList.Add("bool2",  "F");
			remoteList.Add("int1",    "1");
		}


		/// <summary>
		/// Clears the contents of the cache.
		/// </summary>
		public override void ResetRemoteList()
		{
			// After this, every GetSetting returns its default until the list is reloaded.
			remoteList = null;
		}

		/// <summary>
		/// Returns the handler without running it; the caller must run DoCall to load the settings
		/// into this object.
		/// </summary>
		public AsynchRequestHandlerGetTransAccountSettings GetList(string transAccount)
		{
			AsynchRequestHandlerGetTransAccountSettings result = new AsynchRequestHandlerGetTransAccountSettings();
			result.TransWrapper = Managers.TransAccountManager.transWrapper;
			result.transAccount = transAccount;
			result.TransAccountSettings = this;
			return result;
		}

		/// <summary>
		/// Required by the base class; settings are fetched per account through
		/// GetList(string), so this overload returns null.
		/// </summary>
		public override AsynchRequestHandler GetList()
		{
			return null;
		}
	}
}
