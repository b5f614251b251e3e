using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
	/// <summary>
	/// Role numbers in field 6 of the sample trans-account files that MockDownloadBatchTest reads
	/// (the server's role ids, as in TestConstants).
	/// </summary>
	public enum RoleFilter
	{
		Clinical = TestConstants.RoleIdClinical,
		Dictating = TestConstants.RoleIdDictating,
		MedicalRecordManager = TestConstants.RoleIdMRAdmin
	}
}
