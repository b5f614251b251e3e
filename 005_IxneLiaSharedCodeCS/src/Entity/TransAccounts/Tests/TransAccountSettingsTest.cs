/*
 * Tests TransAccountSettings lookups against a settings list filled in by hand, plus one fetch of
 * the remote list. SetUp initializes the trans account manager and preloads string, bool and int
 * entries, so GetSetting is checked without a server call.
 */
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.TransAccounts.Tests
{
	[TestFixture]
	public class TransAccountSettingsTest : IxneLiaTest
	{
		public TransAccountSettings transAccountSettings;

		[Test]
		public void GetList_Remote() 
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			
			// The list filled in SetUp already counts as initialized. ResetRemoteList clears it,
			// and GetList("demo") then repopulates remoteList.
			Assert.IsTrue(transAccountSettings.IsRemoteListInitialized);
			transAccountSettings.ResetRemoteList();
			Assert.IsFalse(transAccountSettings.IsRemoteListInitialized);
			
			AsynchRequestHandlerGetTransAccountSettings handler = transAccountSettings.GetList("demo");
			handler.DoCall();
			
			Assert.IsNotNull(transAccountSettings.remoteList);
		}
		
		[Test]
		public void GetFieldVisbilityTest()
		{
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			
			transAccountSettings.remoteList = new KeyedList();
			transAccountSettings.remoteList.Add("FieldVisibility.CreateReport.VoiceId", "0");
			transAccountSettings.remoteList.Add("FieldVisibility.CreateReport.OrderId", "1");
			
			Assert.IsTrue(transAccountSettings.IsRemoteListInitialized);
						
			FieldVisibility value;
			// A stored "0" maps to Required and "1" to Optional; the missing Tag key returns the
			// default passed in.
			value = transAccountSettings.GetSetting("FieldVisibility.CreateReport.VoiceId", FieldVisibility.Optional);
			Assert.AreEqual(FieldVisibility.Required, value);

			value = transAccountSettings.GetSetting("FieldVisibility.CreateReport.OrderId", FieldVisibility.Optional);
			Assert.AreEqual(FieldVisibility.Optional, value);

			value = transAccountSettings.GetSetting("FieldVisibility.CreateReport.Tag", FieldVisibility.Hidden);
			Assert.AreEqual(FieldVisibility.Hidden, value);
		}

		[Test]
		public void GetSettingTests()
		{
			Assert.IsTrue(transAccountSettings.IsRemoteListInitialized);

			string stringValue;
			
			stringValue = transAccountSettings.GetSetting("string1", "default1");
			Assert.AreEqual("string sample1", stringValue);
			
			stringValue = transAccountSettings.GetSetting("string2", "default1");
			Assert.AreEqual("default1", stringValue);
			
			
			bool boolValue;

			// Per these assertions, "T" yields true, "F" false and "t" false. "false" is not read
			// as a value, so its default true comes back, and the missing bool5 also gets its
			// default.
			boolValue = transAccountSettings.GetSetting("bool1", false);
			Assert.AreEqual(true, boolValue);

			boolValue = transAccountSettings.GetSetting("bool2", true);
			Assert.AreEqual(false, boolValue);

			boolValue = transAccountSettings.GetSetting("bool3", false);
			Assert.AreEqual(false, boolValue);

			boolValue = transAccountSettings.GetSetting("bool4", true);
			Assert.AreEqual(true, boolValue);

			boolValue = transAccountSettings.GetSetting("bool5", true);
			Assert.AreEqual(true, boolValue);

			
			
			int intValue;
			
			// A non-numeric value ("aabbcc") and a missing key both fall back to the default -1.
			intValue = transAccountSettings.GetSetting("int1", -1);
			Assert.AreEqual(1, intValue);
			
			intValue = transAccountSettings.GetSetting("int2", -1);
			Assert.AreEqual(-1, intValue);
			
			intValue = transAccountSettings.GetSetting("int3", -1);
			Assert.AreEqual(-1, intValue);
			
		}
		
		[SetUp]
		public void SetUp() 
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();
			
			transAccountSettings = new TransAccountSettings();
			
			transAccountSettings.remoteList = new KeyedList();
			transAccountSettings.remoteList.Add("string1", "string sample1");
			transAccountSettings.remoteList.Add("bool1", "T");
			transAccountSettings.remoteList.Add("bool2", "F");
			transAccountSettings.remoteList.Add("bool3", "t");
			transAccountSettings.remoteList.Add("bool4", "false");
			
			transAccountSettings.remoteList.Add("int1", "1");
			transAccountSettings.remoteList.Add("int2", "aabbcc");
		}
		
		[TestFixtureTearDown]
		public void TestFixtureTearDown() 
		{
			// Destroy runs once, when the fixture finishes.
			Managers.Destroy();
		}			
	}
}
