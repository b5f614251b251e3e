using System;

using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.WebService
{
    /// <summary>
    /// General purpose utility methods
    /// </summary>
    public class Util
    {
        public Util()
        {
        }

        /// <summary>
        /// Create a physician object with the specified identifier
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public static Physician createPhysician(string id, string lastname, string firstname)
        {
            Physician p = new Physician();

            p.id = id;
            p.lastName = lastname;
            p.firstName = firstname;

            return p;
        }

        /// <summary>
        /// Create a voice worktype object with the specified identifier
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public static VoiceWorktype createVoiceWorktype(string name, string desc)
        {
            // The name doubles as the worktype id.
            VoiceWorktype wt = new VoiceWorktype();

            wt.id = name;
            wt.description = desc;

            return wt;
        }

        /// <summary>
        /// Returns the specified patient's name, lastName first, firstName last,
        /// with correct formatting.
        /// </summary>
        /// <param name="patient"></param>
        /// <returns></returns>
        public static string getPatientFullName(Patient patient)
        {
            string patientFullName = "";

            // A null patient yields an empty string rather than an exception.
            if (patient != null)
            {
                //include the last name
                patientFullName += patient.lastName + ", ";
                patientFullName += patient.firstName;

                //include any middle name
                if (patient.middleName != "")
                {
                    patientFullName += " " + patient.middleName;
                }
            }

            return (patientFullName);
        }
		
        /// <summary>
        /// returns the full name of the physician using legal format.
        /// </summary>
        /// <param name="phys"></param>
        /// <returns></returns>
        public static string getPhysicianFullName(Physician phys)
        {
            string physName = "";
            if (phys != null)
            {
                // First name always leads, followed by one space even when it is empty or null.
                physName += phys.firstName + " ";
                if (phys.middleName != "")
                {
                    physName += phys.middleName + " ";
                }
                physName += phys.lastName;
                // The title goes after the last name, for example "John A Smith MD"; an empty
                // title adds nothing.
                if (phys.title != "")
                {
                    physName += " " + phys.title;
                }
            }
            return physName;
        }

        /// <summary>
        /// Returns the specified MT's full name, with a space between
        /// the first and last name.
        /// </summary>
        /// <returns></returns>
        public static String getMTFullName(Transcriptionist mt)
        {
            string mtFullName = "";

            if (mt != null)
            {
                //include the first name
                mtFullName += mt.firstName;

                //and last...
                if (mt.lastName != "")
                {
                    mtFullName += " " + mt.lastName;
                }
            }

            return (mtFullName);
        }

        /// <summary>
        /// Returns the specified MT's name, with the last name followed by
        /// a comma and the first name.
        /// </summary>
        /// <returns></returns>
        public static String getMTFullNameLastFirst(Transcriptionist mt)
        {
            string mtFullName = "";

            if (mt != null)
            {
                //include the last name
                mtFullName += mt.lastName;

                //and first...
                if (mt.firstName != "")
                {
                    mtFullName += ", " + mt.firstName;
                }
            }

            return (mtFullName);
        }

        /// <summary>
        /// Returns the specified reviewers's name, with a space between
        /// the first and last name.
        /// </summary>
        /// <returns></returns>
        public static String getReviewerFullName(QAReviewer rev)
        {
            string revName = "";

            if (rev != null)
            {
                //include the first name
                revName += rev.firstName;

                //and last...
                if (rev.lastName != "")
                {
                    revName += " " + rev.lastName;
                }
            }

            return (revName);
        }

        /// <summary>
        /// Returns the worktype ID and Description (when both are present), the
        /// worktype description (when the id isn't present), or the worktype id
        /// (when no descripton exists) separated by a dash.
        /// </summary>
        /// <param name="wt"></param>
        /// <returns></returns>
        public static string getWorktypeIDorDesc(ReportWorktype wt)
        {
            string id = "";

            if (wt != null)
            {
                // Null and empty are treated alike here, unlike the name helpers, which compare
                // only with "".
                if ((TextUtil.NothingToBlank(wt.description) != "") && (TextUtil.NothingToBlank(wt.name) != ""))
                {
                    // For example name "A12" and description "Letter" give "A12 - Letter".
                    id = wt.name + " - " + wt.description;
                }
                else if (TextUtil.NothingToBlank(wt.description) != "")
                {
                    id = wt.description;
                }
                else
                {
                    // Reached when the description is blank; may return null if the name is null.
                    id = wt.name;
                }
            }

            return (id);
        }
    }
}
