//#define WORD2007

using System;
using System.Net;
using System.Web;
using System.Threading;
using System.Windows.Forms;
using System.Web.Services.Protocols;

using NUnit.Framework;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService.Dtos;


namespace IxneLia.SharedCodeCS.WebService.Tests {
  /// <summary>
  /// Summary description for TransWrapperTest.
  /// </summary>
  [TestFixture]
  public class TransWrapperTest_Connect : TransWrapperTest {
    //---- Tests ------------------------------------------------------------------------
    [Test]
    public void Connect_FirstConnection() {
      // Only node 0 is online, so a brand-new wrapper must set the static PreferredUrl, and it
      // must not point at node 1.
      setNodeStatus("online", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);

      TransWrapper tw = new TransWrapper();
      Assert.IsNotNull(TransWrapper.PreferredUrl);
      Assert.IsFalse(IsOnNode1(TransWrapper.PreferredUrl));
    }

    /// <summary>
    /// Node 1 alone is online, so the first wrapper pins PreferredUrl there. Node 0 then comes
    /// back, and a second wrapper must still follow PreferredUrl rather than choose node 0.
    /// </summary>
    [Test]
    public void Connect_NotFirstConnectionsShouldFollowFirst() {
      setNodeStatus("online", transServiceName, nodes[1]);
      setNodeStatus("disabled", transServiceName, nodes[0]);
      TransWrapper tw1 = new TransWrapper();
      Assert.IsTrue(IsOnNode1(TransWrapper.PreferredUrl));
      Assert.IsTrue(IsOnNode1(tw1.ServerUrl));

      setNodeStatus("online", transServiceName, nodes[0]);
      TransWrapper tw2 = new TransWrapper();
      Assert.IsTrue(IsOnNode1(TransWrapper.PreferredUrl));
      Assert.IsTrue(IsOnNode1(tw2.ServerUrl));
    }

    /// <summary>
    /// After the first wrapper settles on node 1, node 1 is disabled and node 0 is enabled. The
    /// next new wrapper must move both PreferredUrl and its own ServerUrl to node 0.
    /// </summary>
    [Test]
    public void Connect_SecondConnectionToInvalidNodeShouldMigrate() {
      setNodeStatus("online", transServiceName, nodes[1]);
      setNodeStatus("disabled", transServiceName, nodes[0]);
      TransWrapper tw1 = new TransWrapper();
      Assert.IsTrue(IsOnNode1(TransWrapper.PreferredUrl));
      Assert.IsTrue(IsOnNode1(tw1.ServerUrl));

      setNodeStatus("online", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);
      setNodeStatus("online", transServiceName, nodes[0]);
      TransWrapper tw2 = new TransWrapper();
      Assert.IsFalse(IsOnNode1(TransWrapper.PreferredUrl));
      Assert.IsFalse(IsOnNode1(tw2.ServerUrl));
    }

    [Test]
    public void Connect_AllConectionsShouldMigrateToPreferredUrl() {
      setNodeStatus("online", transServiceName, nodes[1]);
      setNodeStatus("disabled", transServiceName, nodes[0]);

      // These use the shared authentication cookie
      TransWrapper tw1 = new TransWrapper();
      TransWrapper tw2 = new TransWrapper();
      tw1.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      tw2.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      Assert.IsTrue(IsOnNode1(TransWrapper.PreferredUrl));
      Assert.IsTrue(IsOnNode1(tw1.ServerUrl));
      Assert.IsTrue(IsOnNode1(tw2.ServerUrl));

      // Both should move to node 0
      setNodeStatus("online", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);
      // This call is what lets tw1 find node 1 disabled. The assertions then expect both the
      // shared PreferredUrl and tw1 to be on node 0.
      tw1.wait(0);
      Assert.IsFalse(IsOnNode1(TransWrapper.PreferredUrl));
      Assert.IsFalse(IsOnNode1(tw1.ServerUrl));

      // Only tw2 should move back to node 1
      setNodeStatus("online", transServiceName, nodes[1]);
      // tw2 has made no call since the switch, so it still reports node 1. After its own wait(0),
      // it follows PreferredUrl to node 0 even though node 1 is back online.
      Assert.IsTrue(IsOnNode1(tw2.ServerUrl));
      tw2.wait(0);
      Assert.IsFalse(IsOnNode1(tw2.ServerUrl));
    }

    //---- Helpers ----------------------------------------------------------------------
    private bool IsOnNode1(string url) { 
      // Any URL containing ":81" counts as node 1, and every other URL counts as not node 1.
      return url.IndexOf(":81") != -1;
    }

    /// <summary>
    /// Runs before each test. PreferredUrl and UseSharedAuthentication are static, so they are
    /// reset here along with both node statuses to keep one test's choices from reaching the next.
    /// </summary>
    [SetUp]
    public override void SetUp() {
      setNodeStatus("online", transServiceName, nodes[0]);
      setNodeStatus("online", transServiceName, nodes[1]);
      TransWrapper.PreferredUrl = null;
      TransWrapper.UseSharedAuthentication = true;
    }
  }

  #region TransWrapperTest_Core
  [TestFixture]
  public class TransWrapperTest_Core : TransWrapperTest {
    /// <summary>
    /// wait(0) serves as a minimal server round trip that makes the wrapper pick a node and surface
    /// any connection or authentication failure.
    /// </summary>
    private void MakeSimpleCall() {
      tw.wait(0);
    }

    [Test]
    public void Authenticate() {
      { // Valid
        // Whether the call succeeds or fails, StateOfRequest must return to Pending. After a
        // failed Authenticate, Username and Password must be null rather than keep the earlier
        // valid values.
        Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        Assert.AreEqual(UserNameIxnelia, tw.Username);
        Assert.AreEqual(PasswordIxnelia, tw.Password);
      }
     
      { // Invalid password
        Assert.IsFalse(tw.Authenticate(UserNameIxnelia, PasswordIxnelia + "wrong password", null));
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        Assert.IsNull(tw.Username);
        Assert.IsNull(tw.Password);
      }

      { // Invalid username
        Assert.IsFalse(tw.Authenticate(UserNameIxnelia + "wrong username", PasswordIxnelia, null));
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        Assert.IsNull(tw.Username);
        Assert.IsNull(tw.Password);
      }
    }

    /// <summary>
    /// Covers three cases, each expecting the call to succeed and the state to return to Pending:
    /// authenticated with authentication required, authenticated but not required, and after
    /// resetSession with authentication not required.
    /// </summary>
    [Test]
    public void PingTestABC() {
      { // When authenticated
        Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
        tw.AuthenticationRequired = true;
        MakeSimpleCall();
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
      }

      { // A is authenticated not required, and B is not authenicated
        tw.AuthenticationRequired = false;
        MakeSimpleCall();
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
      }

      { // When session is reset
        tw.resetSession();
        tw.AuthenticationRequired = false;
        MakeSimpleCall();
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
      }
    }
    
    /// <summary>
    /// With no Authenticate call and AuthenticationRequired left unchanged, the call must throw
    /// UnauthenticatedException. The catch checks the state, then rethrows so ExpectedException
    /// still sees the exception.
    /// </summary>
    [Test, ExpectedException(typeof(UnauthenticatedException))]
    public void PingTestD() {
      try {
        MakeSimpleCall();
      } catch (UnauthenticatedException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }
    }

    /// <summary>
    /// With both nodes disabled, an unauthenticated call must fail with
    /// NoTransServerOnlineException. PingTestF checks the same outcome after a successful
    /// Authenticate.
    /// </summary>
    [Test, ExpectedException(typeof(NoTransServerOnlineException))]
    public void PingTestE() {
      tw.AuthenticationRequired = false;
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);
      try {
        MakeSimpleCall();
      } catch (NoTransServerOnlineException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }
    }

    [Test, ExpectedException(typeof(NoTransServerOnlineException))]
    public void PingTestF() {
      Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);
      try {
        MakeSimpleCall();
      } catch (NoTransServerOnlineException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }
    }

    /// <summary>
    /// ServerUrl is read without a prior call, and either node is accepted as long as the URL has
    /// the form node + "/" + service + "/hello".
    /// </summary>
    [Test]
    public void GetNodeWhenBothNodesAreOnline() {
      setNodeStatus("online", transServiceName, nodes[0]);
      setNodeStatus("online", transServiceName, nodes[1]);

      string actual_Url = tw.ServerUrl;
      if (!(actual_Url.Equals (nodes[0] + "/" + transServiceName + "/hello")) &&
          !(actual_Url.Equals (nodes[1] + "/" + transServiceName + "/hello"))) {
        Assert.Fail("Returned server URL: " + actual_Url + " is incorrect");
      }
    }

    /// <summary>
    /// With node 0 disabled, Authenticate and one call must leave ServerUrl on node 1's hello URL.
    /// </summary>
    [Test]
    public void GetNodeWhenOneNodeIsOnline() {
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("online", transServiceName, nodes[1]);
      Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
      MakeSimpleCall();

      string actual_Url = tw.ServerUrl;
      Assert.AreEqual(actual_Url, nodes[1] + "/" + transServiceName + "/hello");
    }

    [Test, ExpectedException(typeof(NoTransServerOnlineException))]
    public void BothNodesDisabled() {
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);

      try {
        MakeSimpleCall();
      } catch (NoTransServerOnlineException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }
    }

    /// <summary>
    /// The first GetUserRelationships is expected to fail because both nodes are down. Once node 1
    /// is re-enabled, the same wrapper must recover on its next call without calling Authenticate
    /// again.
    /// </summary>
    [Test]
    public void NodeDisabledThenReenabled() {
      setNodeStatus("disabled", transServiceName, nodes[0]);
      Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
      setNodeStatus("disabled", transServiceName, nodes[1]);

      try {
        tw.GetUserRelationships();
      } catch (NoTransServerOnlineException) {
        // Expected
      }

      setNodeStatus("online", transServiceName, nodes[1]);
      tw.GetUserRelationships();
    }

    /// <summary>
    /// The first call lands on node 1. The nodes are then swapped so only node 0 is online, and the
    /// wrapper must migrate without throwing.
    /// </summary>
    [Test]    
    public void NodeMigrationUnauthenticated() {
      tw.AuthenticationRequired = false;
      
      setNodeStatus("disabled", transServiceName, nodes[0]);
      MakeSimpleCall();

      setNodeStatus("disabled", transServiceName, nodes[1]);
      setNodeStatus("online", transServiceName, nodes[0]);
      // Had to put this in because it would hang on the following api call not being able to find the node.  It recognizes the new node when you call it the second time.
      MakeSimpleCall();
    }

    // When a node connects and has to DblLogin, it previously wasn't giving the correct exception
    // because it wasn't supposed to be used anymore.
    // The new version does relogin the user, so this is unnecessary.
    [Test]    
    public void NodeMigrationAuthenticated() {
      // Same migration as the unauthenticated case but with a logged-in session; the test passes
      // only if neither call throws.
      setNodeStatus("disabled", transServiceName, nodes[0]);
      Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
      MakeSimpleCall();

      setNodeStatus("disabled", transServiceName, nodes[1]); // force TransWrapper to use nodes[0]
      setNodeStatus("online", transServiceName, nodes[0]);
      MakeSimpleCall();
    }
 
    /// <summary>
    /// A second thread cancels after 500 while wait(1000) is still running, so wait must throw
    /// RequestCancelledException and the state must be back at Pending.
    /// </summary>
    [Test, ExpectedException(typeof(RequestCancelledException))]
    public void RequestCancelled() {
      Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));

      Thread delayedCancel = new Thread(new ThreadStart(DelayedCancelRequest));
      delayedCancel.Start();
      try {
        tw.wait(1000);
      } catch (RequestCancelledException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }    
    }

    private void DelayedCancelRequest() {
      Thread.CurrentThread.Name = "Delayed canceller";
      Thread.Sleep(500);
      Log.logEvent ("Cancelling request");
      tw.cancelRequest();
      // This assertion runs on the canceller thread, so a failure here is thrown on that thread
      // and not on the one running the test method.
      Assert.AreEqual(TransWrapper.RequestState.Canceled, tw.StateOfRequest);
    }

    /// <summary>
    /// After resetSession, the next call must still succeed, and leave the state Pending, without a
    /// new Authenticate.
    /// </summary>
    [Test]
    public void SessionTimeoutAuthenticated() {
      Assert.IsTrue(tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null));
      tw.GetUserRelationships();
      tw.resetSession();
      tw.GetUserRelationships();
      Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
    }

    [Test]
    public void GetTransServerUrlFromClusterManager() {
      Assert.IsTrue(tw.getTransServerUrlFromClusterManager().Length > 0);
    }
    
    /// <summary>
    /// With both nodes disabled, asking for a server URL directly must throw
    /// NoTransServerOnlineException.
    /// </summary>
    [Test, ExpectedException(typeof(NoTransServerOnlineException))]
    public void GetTransServerUrlFromClusterManager_RequestCancelledException() {
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);
      tw.getTransServerUrlFromClusterManager();
    }

    #region ServerTimeout
    /// <summary>
    /// ServerTimeout is set to 500, below the 1000 passed to wait, so the call must end in
    /// ServerTimeoutException with the state back at Pending.
    /// </summary>
    [Test, ExpectedException(typeof(ServerTimeoutException))]
    public void ServerTimeout() {
      tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      tw.ServerTimeout = 500;
      try {
        tw.wait(1000);
      } catch (ServerTimeoutException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }
    }
    #endregion

    /// <summary>
    /// DebuggingServerUrl names a host that cannot be reached, yet the call must succeed, so the
    /// wrapper has to recover on a node that is online.
    /// </summary>
    [Test]
    public void NodeDiesUnauthenticated() {
      tw.AuthenticationRequired = false;
      tw.DebuggingServerUrl = "http://thishost_does_not_exist";
      MakeSimpleCall();
    }

    /// <summary>
    /// The first call connects while nodes are online. Once both are disabled and the URL is
    /// unreachable, the only acceptable outcome is NoTransServerOnlineException.
    /// </summary>
    [Test, ExpectedException(typeof(NoTransServerOnlineException))]
    public void NodeDiesUnauthenticatedNoneOnline() {
      tw.AuthenticationRequired = false;
      MakeSimpleCall(); // This pattern forces the unsuspecting wrapper to connect first
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);

      tw.DebuggingServerUrl = "http://thishost_does_not_exist";
      MakeSimpleCall();
    }
    
    /// <summary>
    /// Same recovery as NodeDiesUnauthenticated, but with an authenticated session.
    /// </summary>
    [Test]
    public void NodeDiesAuthenticated() {
      tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      tw.DebuggingServerUrl = "http://thishost_does_not_exist";
      MakeSimpleCall();
    }

    [Test, ExpectedException(typeof(NoTransServerOnlineException))]
    public void NodeDiesAuthenticatedNoneOnline() {
      tw.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      MakeSimpleCall(); // This pattern forces the unsuspecting wrapper to connect first
      setNodeStatus("disabled", transServiceName, nodes[0]);
      setNodeStatus("disabled", transServiceName, nodes[1]);

      tw.DebuggingServerUrl = "http://thishost_does_not_exist";
      try {
        MakeSimpleCall();
      } catch (NoTransServerOnlineException x) {
        Assert.AreEqual(TransWrapper.RequestState.Pending, tw.StateOfRequest);
        throw x;
      }
    }

    #region UseSharedAuthentication
    /// <summary>
    /// With sharing on, both wrappers must hold the very same CookieContainer instance. After they
    /// authenticate as different users, their Username values are expected to match.
    /// </summary>
    [Test]
    public void UseSharedAuthentication_True() {
      TransWrapper.UseSharedAuthentication = true;
      TransWrapper tw1 = new TransWrapper();
      TransWrapper tw2 = new TransWrapper();
      Assert.IsTrue(tw1.CookieContainer == tw2.CookieContainer);
      tw1.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      tw2.Authenticate(UserNameManager, PasswordManager, null);
      Assert.IsTrue(tw1.Username == tw2.Username);
    }

    /// <summary>
    /// With sharing off, each wrapper gets its own CookieContainer, and the two logins keep
    /// distinct usernames.
    /// </summary>
    [Test]
    public void UseSharedAuthentication_False() {
      TransWrapper.UseSharedAuthentication = false;
      TransWrapper tw1 = new TransWrapper();
      TransWrapper tw2 = new TransWrapper();
      Assert.IsFalse(tw1.CookieContainer == tw2.CookieContainer);
      tw1.Authenticate(UserNameIxnelia, PasswordIxnelia, null);
      tw2.Authenticate(UserNameManager, PasswordManager, null);
      Assert.IsFalse(tw1.Username == tw2.Username);
    }
    #endregion
  }
  #endregion
}
