using System;
using System.IO;
using System.Xml.Serialization;

namespace IxneLia.SharedCodeCS.Util
{
	/// <summary>
	/// Saves an object of type T to an XML file and loads it back (System.Xml.Serialization:
	/// public fields and read/write properties).
	/// </summary>
	public static class XMLSerializer<T>
	{
		public static void Save(T obj, string path)
		{
			XmlSerializer serializer = new XmlSerializer(typeof(T));
			using (StreamWriter writer = new StreamWriter(path))
			{
				serializer.Serialize(writer, obj);
			}
		}

		public static T Load(string path)
		{
			XmlSerializer serializer = new XmlSerializer(typeof(T));
			using (StreamReader reader = new StreamReader(path))
			{
				return (T)serializer.Deserialize(reader);
			}
		}
	}
}
