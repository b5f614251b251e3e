using System.Xml.Serialization;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	/// <summary>
	/// This version will do a single test on a server node running behind a load-balancer machine.
	/// </summary>
	[TestFixture]
    public class TransWrapperMultiTest : TransWrapperTest
	{
	}
}
