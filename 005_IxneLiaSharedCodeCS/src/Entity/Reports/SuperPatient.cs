/*
 * Wraps a Patient for display and copying. The ToString overloads build "last, first" text,
 * optionally followed by the MRN, and ClonePatient copies the entity. The edit, delete-reports and
 * merge checks return fixed answers.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using IxneLia.SharedCodeCS.DAO;
	using IxneLia.SharedCodeCS.Util;
    using TransAccounts = IxneLia.SharedCodeCS.Entity.TransAccounts;

	/// <summary>
	/// Summary description for SuperPatient.
	/// </summary>
	public class SuperPatient
	{
		private Patient patient;

		public SuperPatient()
		{
			this.patient = new Patient();
		}

		public SuperPatient(Patient patient)
		{
			this.patient = patient;
		}

		public Patient Patient
		{
			get
			{
				return this.patient;
			}
			set
			{
				this.patient = value;
			}
		} 

		public bool CanDeleteReports ()
		{
			return false;
		}

		public bool CanEdit ()
		{
			return true;
		}

		public bool CanMerge ()
		{
			return false;
		}
		
		public override string ToString()
		{
			string patientString = "";

			patientString += this.Patient.lastName;

			// The separator appears only when both names are non-empty: "A" and "" give "A", while
			// "A" and "B" give "A, B".
			if ( this.Patient.lastName != "" && this.Patient.firstName != "" )
			{
				patientString += ", ";
			}
			patientString += this.Patient.firstName;
		
			return patientString;
		}
		
		public string ToString(bool includeMRN)
		{
			string patientString = "";

			patientString += this.Patient.lastName;

			if ( this.Patient.lastName != "" && this.Patient.firstName != "" )
			{
				patientString += ", ";
			}
			patientString += this.Patient.firstName;

			// The MRN is added in parentheses after the name, e.g. "A, B (123)", even when the
			// name part is empty.
			if(includeMRN)
			{
				patientString = patientString + " (" + this.Patient.mrn + ")";
			}
		
			return patientString;
		}


		public Patient ClonePatient()
		{
			Patient clone = (Patient) EntityUtil.CloneEntity ( this.Patient );
			return clone;
		}
	}
	
}
