using System.Xml.Serialization;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	/// <summary>
	/// Empty concrete subclass of Physician, made especially to get around problems having to do with abstract classes,
	/// reflection initializers, and NUnit testing.
	/// </summary>
	public class CloneablePhysician : Physician
	{
	}
}
