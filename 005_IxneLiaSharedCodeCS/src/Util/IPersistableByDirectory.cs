/*
 * Contract for types that save and load their state using a directory.
 */
namespace IxneLia.SharedCodeCS.Util
{
	internal interface IPersistableByDirectory
	{
		void SaveToPersistence(string directory);
		void LoadFromPersistence(string directory);
	}
}
