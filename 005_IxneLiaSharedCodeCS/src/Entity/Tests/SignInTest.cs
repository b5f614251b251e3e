using NUnit.Framework;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.Tests
{
	/// <summary>
	/// Signing in and out through Managers against the transcription server stand-in, with the
	/// user pwuser of its data, whose password the test changes and sets back.
	/// </summary>
	[TestFixture]
	public class SignInTest : StandInServerTest
	{
		[Test]
		public void SignInChangePasswordAndOut()
		{
			Managers.Initialize();
			Assert.IsFalse(Managers.Authenticate("pwuser", "wrong"));
			Assert.AreEqual(-1, Managers.UserId);

			Assert.IsTrue(Managers.Authenticate("pwuser", "pw-Pass1"));
			Assert.AreEqual(2700, Managers.UserId);
			Assert.AreEqual("pwuser", Managers.Username);

			AsynchRequestHandlerChangePassword change = Managers.ChangePassword("pwuser", "pw-Pass1", "pw-Pass2");
			change.DoCall();
			Assert.IsTrue(change.Result);
			AsynchRequestHandlerAuthenticateEx signIn = Managers.AuthenticateExAsynch("pwuser", "pw-Pass2");
			signIn.DoCall();
			Assert.AreEqual(2700, signIn.Result);

			AsynchRequestHandlerChangePasswordEx back = Managers.ChangePasswordEx(Managers.UserAccount, "pw-Pass1");
			back.DoCall();
			Assert.IsTrue(back.Result);
			AsynchRequestHandlerAuthenticate again = Managers.AuthenticateAsynch("pwuser", "pw-Pass1");
			again.Begin();
			again.WaitForRequestToComplete();
			Assert.IsTrue(again.Result);

			Managers.Destroy();
			Assert.AreEqual(-1, Managers.UserId);
			Assert.IsNull(Managers.Username);
		}

		[Test]
		public void AuthenticateExMustChangePassword()
		{
			Managers.Initialize();
			AsynchRequestHandlerAuthenticateEx signIn = Managers.AuthenticateExAsynch("newuser", "new-Pass1");
			signIn.DoCall();
			// -101: signed in, but the password must be changed; the account is loaded all the same.
			Assert.AreEqual(-101, signIn.Result);
			Assert.AreEqual("newuser", Managers.Username);
		}
	}
}
