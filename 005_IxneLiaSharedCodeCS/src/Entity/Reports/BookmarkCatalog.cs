using System;
using System.Collections;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Knows the bookmark names a report template may hold and fills them from the fields of
	/// Report. A name it does not know gets null, and so does a plain field copy whose field is
	/// unset; derived values (dates, full names, initials, the REF1_ group) are "" instead.
	/// </summary>
	public class BookmarkCatalog
	{
		public const string HeaderPrefix = "HEADER_";
		public const string FooterPrefix = "FOOTER_";
		public const string ValidBookmarkKey = "validBookmark";
		public const string ValidBookmarkCountKey = "validBookmarkCnt";

		/// <summary>
		/// The names of the physician group that GetPhysicianValue fills.
		/// </summary>
		private static readonly string[] PhysicianFields = { "ADDRESS1", "PAGER", "CITY", "DEGREE", "SUFFIX", "FAX",
			"FIRSTNAME", "MIDDLENAME", "LASTNAME", "PHONE", "PHYSICIANID", "STATE", "ZIP", "FULLNAME", "INITIALS" };

		private ReportEx report = null;

		public ReportEx Report
		{
			get { return report; }
			set { report = value; }
		}

		/// <summary>
		/// Sets every key of bookmarks to its value for Report; the keys are copied first because
		/// the table cannot change while it is enumerated.
		/// </summary>
		public void PopulateBookmarks(Hashtable bookmarks)
		{
			ArrayList names = new ArrayList(bookmarks.Keys);
			foreach (string name in names)
			{
				bookmarks[name] = GetBookmarkValue(name);
			}
		}

		/// <summary>
		/// Returns a new table without the entries whose value is null.
		/// </summary>
		public Hashtable RemoveNullBookmarks(Hashtable bookmarks)
		{
			Hashtable ret = new Hashtable();
			foreach (DictionaryEntry entry in bookmarks)
			{
				if (entry.Value != null)
				{
					ret.Add(entry.Key, entry.Value);
				}
			}
			return ret;
		}

		/// <summary>
		/// The document keeps the names of the bookmarks filled so far as custom properties
		/// validBookmark1..N with the count in validBookmarkCnt. Returns the properties to add for
		/// the bookmarks not yet listed, numbered on from N, with the new count; empty when every
		/// bookmark is already listed.
		/// </summary>
		public Hashtable GetNewCustomPropertyBookmarkCatalog(Hashtable bookmarks, Hashtable customProperties)
		{
			int count = 0;
			if (customProperties[ValidBookmarkCountKey] != null)
			{
				count = Convert.ToInt32(customProperties[ValidBookmarkCountKey]);
			}
			ArrayList known = new ArrayList();
			for (int i = 1; i <= count; i++)
			{
				known.Add(customProperties[ValidBookmarkKey + i]);
			}

			Hashtable ret = new Hashtable();
			foreach (string name in bookmarks.Keys)
			{
				if (!known.Contains(name))
				{
					count++;
					ret.Add(ValidBookmarkKey + count, name);
				}
			}
			if (ret.Count > 0)
			{
				ret.Add(ValidBookmarkCountKey, count.ToString());
			}
			return ret;
		}

		/// <summary>
		/// HEADER_ and FOOTER_ copies of a bookmark take the value of the bare name.
		/// </summary>
		internal object GetBookmarkValue(string name)
		{
			if (name.StartsWith(HeaderPrefix))
				name = name.Substring(HeaderPrefix.Length);
			else if (name.StartsWith(FooterPrefix))
				name = name.Substring(FooterPrefix.Length);

			if (name.StartsWith("REF1_PHYS_"))
			{
				// Only the first routing slip is a bookmark group of its own; without one, the names
				// of the group are blanked.
				if (report.routingSlips == null || report.routingSlips.Length == 0)
				{
					return Array.IndexOf(PhysicianFields, name.Substring(10)) >= 0 ? "" : null;
				}
				return GetPhysicianValue(name.Substring(10), report.routingSlips[0].physician);
			}
			if (name.StartsWith("DICT_PHYS_"))
				return GetPhysicianValue(name.Substring(10), report.dictating);
			if (name.StartsWith("ORDER_PHYS_"))
			{
				if (name == "ORDER_PHYS_PREFIX")
					return report.order.orderingPhysician.title;
				return GetPhysicianValue(name.Substring(11), report.order.orderingPhysician);
			}

			switch (name)
			{
				// dates
				case "ADMIT_DATE": return FormatDate(report.order.admitDate, "d");
				case "ADMIT_DATE_TIME": return FormatDate(report.order.admitDate, "G");
				case "DATE_OF_SERVICE":
				case "DOS": return FormatDate(report.order.dateOfService, "MMMM dd, yyyy");
				case "ORDER_DATE_OF_TRANSACTION":
				case "ORDER_DATE_TIME_OF_TRANSACTION": return FormatDate(report.order.dateOfService, "yyyy/MM/dd");
				case "ORDER_DOT": return FormatDate(report.order.dateOfService, "MM/dd/yyyy");
				case "DICT_DATE_COMPLETE": return FormatDate(report.voice.endDate, "d");
				case "DICT_DATE_TIME_COMPLETE": return FormatDate(report.voice.endDate, "G");
				case "DICT_CREATION_DATE": return FormatDate(report.voice.creationDate, "d");
				case "DICT_EXT_CREATION_DATE": return FormatDate(report.voice.extCreationDate, "d");
				case "PATIENT_DATE_OF_BIRTH": return FormatDate(report.patient.dob, "yyyy/MM/dd");
				case "PATIENT_DOB": return FormatDate(report.patient.dob, "MM/dd/yyyy");
				case "PATIENT_DATE_TIME_OF_BIRTH": return FormatDate(report.patient.dob, "yyyy/MM/dd hh:mm:ss tt");

				// order and location
				case "ASSIGNED_LOCATION_BED": return report.order.assignedBed;
				case "ASSIGNED_LOCATION_BUILDING": return report.order.assignedBuilding;
				case "ASSIGNED_LOCATION_DESCRIPTION": return report.order.assignedLocDesc;
				case "ASSIGNED_LOCATION_FLOOR": return report.order.assignedFloor;
				case "ASSIGNED_LOCATION_POC": return report.order.assignedPoc;
				case "ASSIGNED_LOCATION_ROOM": return report.order.assignedRoom;
				case "ORDER_ENTERED_BY": return report.order.enteredBy;
				case "ORDER_ENTERERS_LOC": return report.order.entryLocation;
				case "ORDER_ENTERING_ORG": return report.order.enteringOrganization;
				case "ORDER_ORDERID": return report.order.id;
				case "ORDER_ORDERING_PROVIDER": return report.order.orderingPhysician.id;
				case "ORDER_STUDY_DESCRIPTION": return report.order.description;

				// dictation and report
				case "DICT_DOC": return report.dictating.id;
				case "DICT_JOB_NUM": return report.voice.voiceId;
				case "DICT_ORIG_ID": return report.voice.extJobId;
				case "DICT_TRANS_NUM": return report.globalTelsarixTransId;
				case "DICT_WORK_TYPE":
				case "WORK_TYPE_NAME": return report.reportWorktype.name;
				case "WORK_TYPE_DESCRIPTION": return report.reportWorktype.description;
				case "COMMENTS": return report.tag;
				case "REFER_PHYSICIANS": return GetReferringPhysicians();

				// patient
				case "PATIENT_FIRSTNAME": return report.patient.firstName;
				case "PATIENT_MIDDLENAME": return report.patient.middleName;
				case "PATIENT_LASTNAME": return report.patient.lastName;
				case "PATIENT_FULLNAME": return FullName(report.patient.firstName, report.patient.middleName, report.patient.lastName, null);
				case "PATIENT_PATIENTID": return report.patient.mrn;
				case "PATIENT_ID_EXTERNAL": return report.patient.externalId;
				case "PATIENT_SEX": return report.patient.gender;
				case "PATIENT_SSN": return report.patient.ssn;
				case "PATIENT_RELIGION": return report.patient.religion;
				case "PATIENT_NATIONALITY": return report.patient.nationality;
				case "PATIENT_MOTHERS_ID": return report.patient.mothersId;
				case "PATIENT_MOTHERS_MAIDEN_NAME": return report.patient.mothersMaidenName;

				// transcriptionist
				case "TRANS_FIRSTNAME": return report.transcriptionist.firstName;
				case "TRANS_LASTNAME": return report.transcriptionist.lastName;
				case "TRANS_TRANSID": return report.transcriptionist.id;
				case "TRANS_INITIALS": return Initials(report.transcriptionist.firstName, report.transcriptionist.middleName, report.transcriptionist.lastName).ToLower();
			}
			return null;
		}

		/// <summary>
		/// The physician group shared by DICT_PHYS_, ORDER_PHYS_ and REF1_PHYS_; ADDRESS1 is the
		/// pager field and DEGREE and SUFFIX are the title.
		/// </summary>
		private object GetPhysicianValue(string field, Physician physician)
		{
			switch (field)
			{
				case "ADDRESS1":
				case "PAGER": return physician.pager;
				case "CITY": return physician.city;
				case "DEGREE":
				case "SUFFIX": return physician.title;
				case "FAX": return physician.faxNumber;
				case "FIRSTNAME": return physician.firstName;
				case "MIDDLENAME": return physician.middleName;
				case "LASTNAME": return physician.lastName;
				case "PHONE": return physician.phone;
				case "PHYSICIANID": return physician.id;
				case "STATE": return physician.state;
				case "ZIP": return physician.zip;
				case "FULLNAME": return FullName(physician.firstName, physician.middleName, physician.lastName, physician.title);
				case "INITIALS": return Initials(physician.firstName, physician.middleName, physician.lastName);
			}
			return null;
		}

		/// <summary>
		/// One line per routing slip, "First Last, Title", lines joined by CRLF.
		/// </summary>
		private string GetReferringPhysicians()
		{
			string ret = "";
			if (report.routingSlips == null)
				return ret;
			foreach (RoutingSlip rs in report.routingSlips)
			{
				if (ret.Length > 0)
					ret += "\r\n";
				ret += FullName(rs.physician.firstName, null, rs.physician.lastName, rs.physician.title);
			}
			return ret;
		}

		/// <summary>
		/// The non-empty names joined by spaces, then ", " and the title when there is one.
		/// </summary>
		private static string FullName(string first, string middle, string last, string title)
		{
			string ret = "";
			foreach (string part in new string[] { first, middle, last })
			{
				if (!string.IsNullOrEmpty(part))
					ret += (ret.Length > 0 ? " " : "") + part;
			}
			if (ret.Length > 0 && !string.IsNullOrEmpty(title))
				ret += ", " + title;
			return ret;
		}

		/// <summary>
		/// The first letters of the names, case kept; none without both a first and a last name.
		/// </summary>
		private static string Initials(string first, string middle, string last)
		{
			if (string.IsNullOrEmpty(first) || string.IsNullOrEmpty(last))
				return "";
			return first.Substring(0, 1) + (string.IsNullOrEmpty(middle) ? "" : middle.Substring(0, 1)) + last.Substring(0, 1);
		}

		private static string FormatDate(string date, string format)
		{
			if (string.IsNullOrEmpty(date))
				return "";
			return DateUtil.ParseOracleDate(date).ToString(format);
		}
	}
}
