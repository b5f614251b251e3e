/*
 * Turns a PatientSearchCriteria into readable text made of "Field: value; " pieces. Null or empty
 * fields are skipped. Trans accounts come first as a comma-separated list, and the final separator
 * is removed.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using System;
	using System.Data .OleDb;
	using IxneLia.SharedCodeCS.DAO;
	using IxneLia.SharedCodeCS.Util;

	/// <summary>
	/// Summary description for SuperPatientSearchCriteria.
	/// </summary>
	public class SuperPatientSearchCriteria
	{
		private PatientSearchCriteria _psc;
		
		public SuperPatientSearchCriteria (PatientSearchCriteria psc)
		{
			this._psc= psc;
		}

		/// <summary>
		/// Returns appendTo unchanged when fieldValue is null or empty; otherwise it adds
		/// "fieldName: fieldValue; ".
		/// </summary>
		public string AppendText (string appendTo, string fieldName, string fieldValue)
		{
			if (fieldValue != null)
			{
				if (!fieldValue.Equals(""))
				{
					appendTo = appendTo + fieldName + ": " + fieldValue + "; ";
				}
			}

			return appendTo;
		}

		private string  AppendTransAccountCriteria (string appendTo, string [] transAccounts)
		{
			string accounts = "";
			foreach( string ta in transAccounts)
			{
				accounts = accounts + ta + ", ";
			}
			
			// Drops the trailing ", ". With an empty array, accounts stays empty and AppendText
			// adds nothing.
			if(accounts.EndsWith(", "))
			{
				accounts = accounts.Substring(0, accounts.Length-2);
			}
			
			appendTo = AppendText (appendTo, "Trans Account(s)", accounts);

			return appendTo;
		}

		public override string ToString()
		{
			string psc = "";

			// A null account array is skipped instead of being enumerated.
			if(this._psc.transAccounts != null)
			{
				psc = AppendTransAccountCriteria ( psc, this._psc.transAccounts );
			}

			psc = AppendText ( psc, "Lastname", this._psc.lastName );
			psc = AppendText ( psc, "Firstname", this._psc.firstName );
			psc = AppendText ( psc, "MI", this._psc.middleName );
			psc = AppendText ( psc, "MRN", this._psc.mrn );
			psc = AppendText ( psc, "SSN", this._psc.ssn );
			psc = AppendText ( psc, "DOB", this._psc.dob );

			// Removes the last "; ", e.g. "MRN: 42; " becomes "MRN: 42"; with no criteria set the
			// result is empty.
			if(psc.EndsWith("; "))
			{
				psc = psc.Substring(0, psc.Length-2);
			}
			return psc;   
		}

	}
}
