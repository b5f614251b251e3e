/*
 * Six role filters whose declaration order gives them values 0 to 5.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
	public enum RoleFilter
	{
		TranscriptionistAndManager,
		Transcriptionist,
		Manager,
		QAReviewer,
		Trainee,
		QAManagement
	}
}
