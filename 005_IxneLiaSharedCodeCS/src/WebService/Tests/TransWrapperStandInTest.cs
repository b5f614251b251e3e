using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	/// <summary>
	/// TransWrapper connecting through the stand-in's cluster manager and signing in to its node.
	/// </summary>
	[TestFixture]
	public class TransWrapperStandInTest : StandInServerTest
	{
		[Test]
		public void ConnectAndSignIn()
		{
			TransWrapper tw = new TransWrapper();
			StringAssert.EndsWith("/transcription-1.3/hello", tw.ServerUrl);
			Assert.IsTrue(tw.Authenticate(UserName, Password, null));
			Assert.AreEqual(2319, tw.GetUserId());
		}

		/// <summary>A refused sign-in keeps no login, so a later call has none to sign in again with.</summary>
		[Test, ExpectedException(typeof(UnauthenticatedException))]
		public void WrongPasswordRefused()
		{
			TransWrapper tw = new TransWrapper();
			Assert.IsFalse(tw.Authenticate(UserName, "not-" + Password, null));
			Assert.IsNull(tw.Username);
			tw.GetUserId();
		}

		/// <summary>The node no longer knows the session: the next call finds the node again and signs in again.</summary>
		[Test]
		public void DroppedSessionSignedInAgain()
		{
			TransWrapper tw = new TransWrapper();
			Assert.IsTrue(tw.Authenticate(UserName, Password, null));
			tw.resetSession();
			Assert.AreEqual(2319, tw.GetUserId());
			Assert.AreEqual(1, tw.CookieContainer.Count);
		}
	}
}
