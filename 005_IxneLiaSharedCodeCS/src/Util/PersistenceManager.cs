/*
 * Holds the folder for persisted data. Setting Directory creates the folder and any missing
 * parents before storing the path, and an existing folder is left as it is. The value stays null
 * until set.
 */
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Util
{
	public class PersistenceManager
	{
		internal string directory = null;

		public string Directory
		{
			get
			{
				return directory;
			}
			set
			{
				System.IO.Directory.CreateDirectory( value );
				directory = value;
			}
		}
	}
}
