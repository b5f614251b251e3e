/*
 * Contract for saving and loading state to one named file; AnnouncementManager implements it.
 */
namespace IxneLia.SharedCodeCS.Util
{
	internal interface IPersistableByFile
	{
		void SaveToPersistence(string filename);
		void LoadFromPersistence(string filename);
	}
}
