/*
 * Builds a one-line, human-readable summary of a ReportSearchCriteria by walking its fields in a
 * fixed order and appending "Label: value; " segments through AppendText. Each array criterion
 * (patients, accounts, physicians, transcriptionists, worktypes) is first joined with ", " by a
 * private helper, which passes the joined text to AppendText. Date ranges appear only when both
 * ends are set. Status flags equal to "on" are collected into one Status segment. ToString trims
 * the final "; " from the result.
 */
using System;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
    public class SuperReportSearchCriteria
    {
        public ReportSearchCriteria ReportSearchCriteria
        {
            get
            {
                return _reportSearchCriteria;
            }
        }

        private ReportSearchCriteria _reportSearchCriteria = null;

        /// <summary>
        /// Stores the criteria as given; ToString reads its fields without a null check, so a null
        /// argument fails only when ToString is called.
        /// </summary>
        public SuperReportSearchCriteria(ReportSearchCriteria rsc)
        {
            _reportSearchCriteria = rsc;
        }

        /// <summary>
        /// Null and "" count as empty; a string of spaces counts as filled.
        /// </summary>
        public bool IsEmpty(string text)
        {
            return text == null || text == "";
        }

        /// <summary>
        /// Returns appendTo unchanged when fieldValue is null or "", otherwise adds a segment, e.g.
        /// ("", "Trans Id", "42") gives "Trans Id: 42; ". Every segment ends in "; ", which
        /// ToString relies on when it trims the end.
        /// </summary>
        public string AppendText(string appendTo, string fieldName, string fieldValue)
        {
            if (fieldValue != null)
            {
                if (fieldValue != "")
                {
                    appendTo = appendTo + fieldName + ": " + fieldValue + "; ";
                }
            }

            return appendTo;
        }

        //=====================
        // Prepare string composite of ReportSearchCriteria

        private string AppendPhysicianCriteria(string appendTo, Physician[] physicians)
        {
            // Joins the last names that are not "" with ", ", so Smith and Lee give "Smith, Lee";
            // an empty array leaves str as "", and AppendText then adds nothing.
            string str = "";

            foreach (Physician physician in physicians)
            {
                if (physician.lastName != "")
                {
                    str = str + physician.lastName + ", ";
                }
            }

            // Cuts the trailing ", " left by the loop; when nothing was added, EndsWith is false
            // and str stays "".
            if (str.EndsWith(", "))
            {
                str = str.Substring(0, str.Length - 2);
            }

            appendTo = AppendText(appendTo, "Physician Lastname(s)", str);

            return appendTo;
        }

        private string AppendTranscriptionistCriteria(string appendTo, Transcriptionist[] mts)
        {
            // Same join-and-trim pattern as the physician helper, applied to transcriptionist last
            // names under the "MT Lastname(s)" label.
            string str = "";

            foreach (Transcriptionist mt in mts)
            {
                if (mt.lastName != "")
                {
                    str = str + mt.lastName + ", ";
                }
            }

            if (str.EndsWith(", "))
            {
                str = str.Substring(0, str.Length - 2);
            }

            appendTo = AppendText(appendTo, "MT Lastname(s)", str);

            return appendTo;
        }

        private string AppendReportWorktypeCriteria(string appendTo, ReportWorktype[] rwts)
        {
            // Joins worktype names rather than descriptions, skipping names that are "".
            string str = "";

            foreach (ReportWorktype rwt in rwts)
            {
                if (rwt.name != "")
                {
                    str = str + rwt.name + ", ";
                }
            }

            if (str.EndsWith(", "))
            {
                str = str.Substring(0, str.Length - 2);
            }

            appendTo = AppendText(appendTo, "ReportWorktype(s)", str);

            return appendTo;
        }

        private string AppendPatientCriteria(string appendTo, Patient[] patients)
        {
            // Builds three separate lists in one pass, so position n in each list need not
            // describe the same patient; e.g. patients (Smith, Ann) and ("", Bob) give last names
            // "Smith" and first names "Ann, Bob".
            string strLast = "";
            string strFirst = "";
            string strMrn = "";

            foreach (Patient patient in patients)
            {
                if (patient.lastName != "")
                {
                    strLast = strLast + patient.lastName + ", ";
                }

                if (patient.firstName != "")
                {
                    strFirst = strFirst + patient.firstName + ", ";
                }

                if (patient.mrn != "")
                {
                    strMrn = strMrn + patient.mrn + ", ";
                }
            }

            if (strLast.EndsWith(", "))
            {
                strLast = strLast.Substring(0, strLast.Length - 2);
            }

            if (strFirst.EndsWith(", "))
            {
                strFirst = strFirst.Substring(0, strFirst.Length - 2);
            }

            if (strMrn.EndsWith(", "))
            {
                strMrn = strMrn.Substring(0, strMrn.Length - 2);
            }

            // These calls fix the output order of last names, first names and MRNs, and each
            // segment is dropped on its own when its list is empty.
            appendTo = AppendText(appendTo, "Patient Lastname(s)", strLast);
            appendTo = AppendText(appendTo, "Patient Firstname(s)", strFirst);
            appendTo = AppendText(appendTo, "Patient MRN(s)", strMrn);

            return appendTo;
        }

        private string AppendTransAccountCriteria(string appendTo, string[] transAccounts)
        {
            string str = "";

            // Unlike the other helpers, this loop appends every account string without an
            // emptiness check.
            foreach (string transAccount in transAccounts)
            {
                str = str + transAccount + ", ";
            }

            if (str.EndsWith(", "))
            {
                str = str.Substring(0, str.Length - 2);
            }

            appendTo = AppendText(appendTo, "Trans Account(s)", str);

            return appendTo;
        }

        public override string ToString()
        {
            // Sections are appended in this order: patients, accounts, trans id, voice,
            // physicians, MTs, worktypes, the three date ranges, and status.
            string str = "";

            // A null array skips its section entirely; an empty array reaches its helper but
            // contributes nothing.
            if (_reportSearchCriteria.searchPatients != null)
            {
                str = AppendPatientCriteria(str, _reportSearchCriteria.searchPatients);
            }

            if (_reportSearchCriteria.searchAccounts != null)
            {
                str = AppendTransAccountCriteria(str, _reportSearchCriteria.searchAccounts);
            }

            str = AppendText(str, "Trans Id", _reportSearchCriteria.transId);

            // Voice is consulted only when the searchVoice object exists; AppendText still drops a
            // null or empty voiceId.
            if (_reportSearchCriteria.searchVoice != null)
            {
                str = AppendText(str, "Voice Id", _reportSearchCriteria.searchVoice.voiceId);
            }

            if (_reportSearchCriteria.searchDictatings != null)
            {
                str = AppendPhysicianCriteria(str, _reportSearchCriteria.searchDictatings);
            }

            if (_reportSearchCriteria.searchTranscriptionists != null)
            {
                str = AppendTranscriptionistCriteria(str, _reportSearchCriteria.searchTranscriptionists);
            }

            if (_reportSearchCriteria.searchReportWorktypes != null)
            {
                str = AppendReportWorktypeCriteria(str, _reportSearchCriteria.searchReportWorktypes);
            }

            // A range is shown as "From - To" only when both ends are filled; a one-sided range is
            // omitted completely.
            if ((!IsEmpty(_reportSearchCriteria.creationDateFrom) && !IsEmpty(_reportSearchCriteria.creationDateTo)))
            {
                str = AppendText(str, "Creation Date", _reportSearchCriteria.creationDateFrom + " - " + _reportSearchCriteria.creationDateTo);
            }

            if (!IsEmpty(_reportSearchCriteria.lastModifiedDateFrom) && !IsEmpty(_reportSearchCriteria.lastModifiedDateTo))
            {
                str = AppendText(str, "Last Modified Date", _reportSearchCriteria.lastModifiedDateFrom + " - " + _reportSearchCriteria.lastModifiedDateTo);
            }

            if (!IsEmpty(_reportSearchCriteria.dateOfServiceFrom) && !IsEmpty(_reportSearchCriteria.dateOfServiceTo))
            {
                str = AppendText(str, "DOS Date", _reportSearchCriteria.dateOfServiceFrom + " - " + _reportSearchCriteria.dateOfServiceTo);
            }

            // Statuses are gathered in a fixed order, and each flag must equal "on" exactly, since
            // string == is an ordinal, case-sensitive comparison.
            string statuses = "";

            if (_reportSearchCriteria.unsignedSearchStatus == "on")
            {
                statuses = statuses + "Unsigned, ";
            }
            if (_reportSearchCriteria.signedSearchStatus == "on")
            {
                statuses = statuses + "Signed, ";
            }
            if (_reportSearchCriteria.incompleteSearchStatus == "on")
            {
                statuses = statuses + "Incomplete, ";
            }
            if (_reportSearchCriteria.rejectedSearchStatus == "on")
            {
                statuses = statuses + "Rejected, ";
            }

            if (_reportSearchCriteria.reviewSearchStatus == "on")
            {
                statuses = statuses + "Review, ";
            }
            if (_reportSearchCriteria.reviewingSearchStatus == "on")
            {
                statuses = statuses + "Reviewing, ";
            }
            if (_reportSearchCriteria.reviewedSearchStatus == "on")
            {
                statuses = statuses + "Reviewed, ";
            }

            // A non-empty statuses string always ends with ", ", so removing the last two
            // characters is safe here, e.g. "Signed, Review, " becomes "Signed, Review".
            if (statuses != "")
            {
                str = AppendText(str, "Status", statuses.Substring(0, statuses.Length - 2));
            }

            // Removes the "; " left by the last AppendText, giving e.g. "Trans Id: 42; Status:
            // Signed"; fully empty criteria return "".
            if (str.EndsWith("; "))
            {
                str = str.Substring(0, str.Length - 2);
            }

            return str;
        }
    }

}
