/*
 * Constant account name, user id, role ids and mapping ids for tests. Three of the string ids
 * share the same value.
 */
namespace IxneLia.SharedCodeCS.Util
{
	public class TestConstants
	{

		public const string AccountAamt = "aamt";
		public const int UserIdIxnelia = 2319;

		public const int RoleIdClinical = 34;

		public const int RoleIdMRAdmin = 26;
		public const int RoleIdDictating = 5;

		public const string voiceWorktypeIdPreMapping = "2043";
		public const string dictatingPhysicianIdPreMapping = "2043";

		public const string extSystemName = "aamt";
		public const string VoiceWorktypID = "2043";
	}
}
