/*
 * Wraps a SOAP transcription endpoint proxy so that each remote call first makes sure a live node
 * is selected, then runs the asynchronous Begin/End pair under a polled deadline and a
 * cancellation check. The node URL comes from a static preferred URL, from the cluster manager's
 * service.url header, or from a configured override. connect builds the proxy. validateNodePrivate
 * reconnects and re-authenticates when the proxy URL no longer matches the preferred one, the node
 * answers offline, or a SOAP or transport error occurs. Credentials and the cookie container are
 * kept either per instance or in static fields, depending on UseSharedAuthentication. A
 * RequestState field goes to Working during validation, back to Pending after each resetting wait,
 * and to Canceled only through cancelRequest.
 */
namespace IxneLia.SharedCodeCS.WebService
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Net;
    using System.Web.Services.Protocols;

    using IxneLia.SharedCode2;
    using IxneLia.SharedCodeCS.Entity;
    using IxneLia.SharedCodeCS.Entity.QA;
    using IxneLia.SharedCodeCS.Entity.Reports;
    using IxneLia.SharedCodeCS.Entity.Voices;
    using IxneLia.SharedCodeCS.Util;
    using MDT2TestAutomation.SoapReferences.TranscriptionEndpoint;

    /// <summary>
    /// Every public wrapper keeps the same order: validateNode, Begin call,
    /// waitUntilRequestCompletes, End call. Dropping validateNode skips failover and
    /// re-authentication, and dropping the wait skips the timeout and cancellation loop. Static
    /// fields such as preferredUrl, lastActivity and the shared credentials belong to the whole
    /// process. A change made through one instance therefore changes how every other instance
    /// behaves on its next call.
    /// </summary>
    public class TransWrapper
    {
        /// <summary>
        /// Selects which storage the Username, Password and CookieContainer properties read and
        /// write. Flipping it after credentials were set makes those properties return the other
        /// store's values, which can still be null, and then reAuthenticate has nothing to retry
        /// with.
        /// </summary>
        internal static bool useSharedAuthentication = false;
        /// <summary>
        /// Process-wide credentials, used only while shared authentication is on. reAuthenticate
        /// reads them through Username and Password and sends them again after a node switch or an
        /// offline answer.
        /// </summary>
        internal static string S_username = null;
        internal static string S_password = null;

        /// <summary>
        /// Process-wide cookie jar created at type initialisation. With shared authentication,
        /// every proxy built by connect gets this same object, so a session cookie obtained by one
        /// instance is also sent by the others.
        /// </summary>
        internal static CookieContainer S_cookieContainer = new CookieContainer();

        public static bool UseSharedAuthentication
        {
            get
            {
                return useSharedAuthentication;
            }
            set
            {
                useSharedAuthentication = value;
            }
        }

        /// <summary>
        /// Reads or writes the static or the per-instance name, chosen by UseSharedAuthentication
        /// at the moment of the call. A null value here makes reAuthenticate throw
        /// UnauthenticatedException instead of logging in again.
        /// </summary>
        public string Username
        {
            get
            {
                if (UseSharedAuthentication)
                {
                    return S_username;
                }
                else
                {
                    return _username;
                }
            }
            set
            {
                if (UseSharedAuthentication)
                {
                    S_username = value;
                }
                else
                {
                    _username = value;
                }
            }
        }

        /// <summary>
        /// Counterpart of Username for the password. authenticateWS, authenticateExWS and the
        /// ChangePassword methods write it, and reAuthenticate sends it back unchanged.
        /// </summary>
        public string Password
        {
            get
            {
                if (UseSharedAuthentication)
                {
                    return S_password;
                }
                else
                {
                    return _password;
                }
            }
            set
            {
                if (UseSharedAuthentication)
                {
                    S_password = value;
                }
                else
                {
                    _password = value;
                }
            }
        }

        /// <summary>
        /// Per-instance storage behind Username, Password and CookieContainer while shared
        /// authentication is off. Each new instance starts with no credentials and an empty cookie
        /// container.
        /// </summary>
        internal string _username = null;
        internal string _password = null;
        internal CookieContainer _cookieContainer = new CookieContainer();

        /// <summary>
        /// The container that connect assigns to each new proxy. Setting a new one here does not
        /// reach the live proxy until connect runs again or resetSession copies it over.
        /// </summary>
        public CookieContainer CookieContainer
        {
            get
            {
                if (UseSharedAuthentication)
                {
                    return S_cookieContainer;
                }
                else
                {
                    return _cookieContainer;
                }
            }
            set
            {
                if (UseSharedAuthentication)
                {
                    S_cookieContainer = value;
                }
                else
                {
                    _cookieContainer = value;
                }
            }
        }

        /// <summary>
        /// Drops session cookies by creating a fresh container and pushing it into the live proxy
        /// at once, so the next request carries no session. With shared authentication the static
        /// container is replaced. Other instances keep the old container in their proxies until
        /// they reconnect.
        /// </summary>
        public void resetSession()
        {
            CookieContainer = new CookieContainer();
            mywebref.CookieContainer = CookieContainer;
        }

        /// <summary>
        /// Time a remote call last started on any instance, set at the top of
        /// waitUntilRequestCompletes. Before the first call it holds the type-initialisation time.
        /// </summary>
        internal static System.DateTime lastActivity = System.DateTime.Now;

        public static System.DateTime LastActivity
        {
            get
            {
                return lastActivity;
            }
        }

        /// <summary>
        /// When true, validateNodePrivate sends isNodeOnline with true, and a false answer leads to
        /// reAuthenticate. findAndConnectToNode also logs in again after every reconnect.
        /// </summary>
        private bool authenticationRequired = true;
        public bool AuthenticationRequired
        {
            get
            {
                return authenticationRequired;
            }
            set
            {
                authenticationRequired = value;
            }
        }

        private int clusterTimeout = 30000;
        public int ClusterTimeout
        {
            get
            {
                return clusterTimeout;
            }
            set
            {
                clusterTimeout = value;
            }
        }

        /// <summary>
        /// -1 means not loaded yet. The first get reads Network/ServerTimeout from Config,
        /// defaulting to 900000 ms (15 minutes), and caches it. The setter caches the value and
        /// also persists it to Config, so it outlives this instance. The value is used as the proxy
        /// Timeout, as the cluster manager lookup timeout, and as the polling deadline in
        /// waitUntilRequestCompletes.
        /// </summary>
        private int serverTimeout = -1;
        public int ServerTimeout
        {
            get
            {
                if (serverTimeout == -1)
                {
                    serverTimeout = Config.getIntegerSetting("Network", "ServerTimeout", 900000);
                }
                return serverTimeout;
            }
            set
            {
                serverTimeout = value;
                Config.SetSetting("Network", "ServerTimeout", value.ToString());
            }
        }

        /// <summary>
        /// Read once at type initialisation. When it is non-empty, connect points every new proxy
        /// at this URL and copies it into preferredUrl, which overrides both the cluster manager's
        /// answer and a validated preferred node.
        /// </summary>
        private static string TargetTransURL = Config.getSetting("Cluster", "TargetTransURL", "");
        /// <summary>
        /// Cluster manager address, read from the Cluster/TransClusterURL setting with a built-in
        /// default. getTransServerUrlFromClusterManager asks it for the service.url header. Being
        /// public and static, any code can repoint it for all instances.
        /// </summary>
        public static string clusterUrl = Config.getSetting("Cluster", "TransClusterURL", "http://cluster.transcription.example/cluster/cluster.jsp?current.service=transcription-1.3");
        public string ClusterUrl
        {
            get
            {
                return clusterUrl;
            }
        }

        /// <summary>
        /// Starts Pending. validateNodePrivate sets Working, cancelRequest turns Working into
        /// Canceled, and connect, a resetting wait, or a failed validation set it back to Pending.
        /// </summary>
        private TransWrapper.RequestState stateOfRequest = TransWrapper.RequestState.Pending;
        public TransWrapper.RequestState StateOfRequest
        {
            get
            {
                return stateOfRequest;
            }
            set
            {
                stateOfRequest = value;
            }
        }

        /// <summary>
        /// The URL the live proxy targets. It can differ from PreferredUrl after DebuggingServerUrl
        /// was set, until the next wrapped call reconnects.
        /// </summary>
        public string ServerUrl
        {
            get
            {
                return mywebref.Url;
            }
        }

        /// <summary>
        /// serverFQDN holds the full proxy URL, not a bare host name. Both connect and
        /// validateNodePrivate fill it from mywebref.Url.
        /// </summary>
        public class ConnectionToServerEstablishedArgs : System.EventArgs
        {
            public string serverFQDN = "";

            public ConnectionToServerEstablishedArgs()
            {
            }
        }

        public delegate void ConnectionToServerEstablishedHandler(object sender, TransWrapper.ConnectionToServerEstablishedArgs e);

        /// <summary>
        /// Raised after each successful connect and after each isNodeOnline request sent by
        /// validateNodePrivate. Handlers run synchronously on the thread making the wrapped call,
        /// so a slow handler delays that call.
        /// </summary>
        public event TransWrapper.ConnectionToServerEstablishedHandler ConnectionToServerEstablished;

        /// <summary>
        /// Invokes the delegate only when at least one handler is attached, so raising the event
        /// with no subscribers does nothing.
        /// </summary>
        protected virtual void OnConnectionToServerEstablished(TransWrapper.ConnectionToServerEstablishedArgs e)
        {
            if (this.ConnectionToServerEstablished != null)
                this.ConnectionToServerEstablished(this, e);
        }

        /// <summary>
        /// Points the live proxy at another URL. validateNodePrivate compares mywebref.Url with
        /// PreferredUrl, so the next wrapped call reconnects to the preferred node unless
        /// PreferredUrl names an equivalent URL. A non-empty TargetTransURL also takes precedence
        /// inside connect.
        /// </summary>
        public string DebuggingServerUrl
        {
            set
            {
                mywebref.Url = value;
            }
        }

        /// <summary>
        /// The generated proxy that carries every call. connect replaces it with a new object, so a
        /// reference taken before a reconnect still points at the previous endpoint and cookie
        /// container.
        /// </summary>
        private TranscriptionEndpointWithCompression mywebref;

        /// <summary>
        /// Constructor
        /// </summary>
        public TransWrapper()
        {
            // Connecting in the constructor means construction throws whatever connect throws,
            // such as NoTransServerOnlineException when the cluster manager returns no node. An
            // instance therefore never exists without a proxy.
            connect();
        }

        /// <summary>
        /// Canceled persists until handled: the next validateNodePrivate throws
        /// RequestCancelledException, and its outer catch returns the state to Pending.
        /// </summary>
        public enum RequestState
        {
            Pending,
            Working,
            Canceled
        }

        /// <summary>
        /// Only a request already in Working can be cancelled. Pending or Canceled stay as they are
        /// and only a log line is written. A running waitUntilRequestCompletes loop notices
        /// Canceled within its next 100 ms poll, aborts the proxy and throws.
        /// </summary>
        public void cancelRequest()
        {
            if (StateOfRequest == TransWrapper.RequestState.Working)
            {
                StateOfRequest = TransWrapper.RequestState.Canceled;
                Log.logEvent("Cancelled request, state was Working");
            }
            else
            {
                Log.logEvent("Ignoring cancellingRequest, current state is " + StateOfRequest);
            }

        }

        /// <summary>
        /// Retrieve the url of a server node from cluster manager.
        /// </summary>
        /// <returns></returns>    
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available on the cluster manager.</exception>
        public string getTransServerUrlFromClusterManager()
        {
            // Asks the cluster manager for the service.url response header, using ServerTimeout as
            // the deadline; the header's value is taken as the node URL. A null result becomes
            // NoTransServerOnlineException, which connect logs and rethrows.
            string serverURL = WebUtil.GetHTTPHeader(clusterUrl, "service.url", ServerTimeout);
            if (serverURL == null)
            {
                throw new NoTransServerOnlineException();
            }
            return serverURL;
        }

        /// <summary>
        /// wait a given amount of time.
        /// <para>
        /// This function is here to check that we can connect to a server.
        /// </para>
        /// </summary>
        /// <param name="waitTimeMillis">time to wait in millieseconds.</param>
        public void wait(int waitTimeMillis)
        {
            // Runs the standard validate, begin, wait and end sequence against the remote wait
            // operation. If the server needs longer than ServerTimeout to answer, the local
            // polling loop aborts the proxy and throws ServerTimeoutException.
            try
            {
                validateNode();
                IAsyncResult result = mywebref.Beginwait(waitTimeMillis, null, null);
                waitUntilRequestCompletes(result, "wait-" + waitTimeMillis);
                mywebref.Endwait(result);
            }
            catch (SoapException e)
            {
                // If translateSoapException returns instead of throwing, wait ends as though it
                // had succeeded.
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }

        /// <summary>
        /// Shared by all instances. connect stores the chosen node here and every
        /// validateNodePrivate compares against it, so when one instance fails over, the others
        /// move to the same node on their next call.
        /// </summary>
        private static string preferredUrl = null;

        // get or set the url of the preferred server to connect to from the TransWrapper
        // when the value is null, the TransWrapper will follow the normal procedure to use
        // the cluster manager and a server
        /// <summary>
        /// The url of the server to connect to preferrably.
        /// <para>
        /// When null, upon next 'requests' the wrapper will follow the normal procedure: use the cluster manager and a server.        
        /// </para>
        /// </summary>
        public static string PreferredUrl
        {
            get
            {
                return preferredUrl;
            }
            // Setting a different URL does not reconnect right away. The next wrapped call sees
            // the mismatch and runs connect, which probes this URL first and falls back to the
            // cluster manager if the probe fails.
            set
            {
                preferredUrl = value;
            }
        }

        /// <summary>
        /// verify quickly that the PreferredURL is connected to an ONLINE server.
        /// <para>
        /// 5 seconds timeout is used, so page developper doesnt have to context switch by this function only!
        /// A delegate call would be a good extension to this function.
        /// </para>
        /// </summary>
        /// <param name="url">Url to verify</param>
        /// <returns>false if connection cannot be established within 5 seconds OR node is offline</returns>
        internal bool IsPreferredUrlValid(string url)
        {
            // Starts false, and the catch below leaves it there. Any exception, including a
            // timeout or an unreachable host, therefore reports the node as not usable, without
            // telling the reasons apart.
            bool isNodeOnline = false;

            // A separate throwaway proxy with its own empty cookie container probes the node.
            // mywebref and the session cookies are left untouched, which also lets this run from
            // connect before any proxy exists.
            TranscriptionEndpoint service = new TranscriptionEndpointWithCompression();
            service.Proxy = ProxyUtil.SetProxy(service.Proxy);
            service.CookieContainer = new CookieContainer();
            // The 5000 ms applies to the probe proxy's own HTTP timeout. The polling loop in
            // waitUntilRequestCompletes still measures against ServerTimeout.
            service.Timeout = 5000;
            service.Url = url;

            try
            {
                // Passes false so that the probe asks only whether the node is up, not whether
                // this session is authenticated on it.
                IAsyncResult asyncResults = service.BeginisNodeOnline(false, null, null);
                //IMASYNC: this before is needed, because we want the verification to timeout after 5 seconds hence we need a true async call... we could accomplish this with a thread as well.
                waitUntilRequestCompletes(false, asyncResults, "isNodeOnline");
                isNodeOnline = service.EndisNodeOnline(asyncResults);
            }
            catch (global::System.Exception)
            {
                //can be timed out...
            }

            return isNodeOnline;
        }

        /// <summary>
        /// This function will check that the setup is as requested. If not, it will create a different connection.
        /// </summary>   
        ///  <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        private void connect()
        {
            // Collects every step into one log entry, flushed once with either the final URL and
            // timeout or the failure text.
            LogEntry logEntry = Log.createLogEntry("");

            if (mywebref != null)
            {
                logEntry.Append("URL was " + mywebref.Url + "...");
            }

            try
            {
                // Three outcomes. With no preferred node, the cluster manager is asked. A
                // preferred node that passes the probe is kept. A preferred node that fails the
                // probe is replaced by the cluster manager's answer. A cluster manager failure
                // leaves through the catch below with NoTransServerOnlineException.
                if (preferredUrl == null)
                {
                    logEntry.Append("Connecting TransWrapper, getting node from cluster manager...");
                    //preferred url is null, get a node in the cluster arrangement
                    preferredUrl = getTransServerUrlFromClusterManager();
                }
                else
                {
                    logEntry.Append("Connecting TransWrapper, validating preferred node...");
                    if (!IsPreferredUrlValid(preferredUrl))
                    {
                        logEntry.Append("node is invalid, getting new one from cluster manager...");
                        preferredUrl = getTransServerUrlFromClusterManager();
                    }
                    else
                    {
                        logEntry.Append("node is OK...");
                    }
                }


                // Builds a new proxy on each connect. It reuses the current CookieContainer, so an
                // existing server session travels with the client to the new node.
                mywebref = new TranscriptionEndpointWithCompression();
                mywebref.Proxy = ProxyUtil.SetProxy(mywebref.Proxy);
                mywebref.CookieContainer = CookieContainer;
                mywebref.Timeout = ServerTimeout;
                mywebref.Url = preferredUrl;

                // The override is applied after the node lookup, so the cluster manager is still
                // contacted when preferredUrl was null. Example: preferredUrl null and
                // TargetTransURL set gives one cluster request, then both the proxy and
                // preferredUrl end up on TargetTransURL. Later connects then probe TargetTransURL
                // as the preferred node.
                if (!string.IsNullOrEmpty(TargetTransURL))
                {
                    mywebref.Url = TargetTransURL;
                    preferredUrl = TargetTransURL;
                }

                ConnectionToServerEstablishedArgs establishedArgs = new ConnectionToServerEstablishedArgs();
                establishedArgs.serverFQDN = mywebref.Url;
                OnConnectionToServerEstablished(establishedArgs);

                logEntry.Flush("Connected to " + mywebref.Url + " (timeout:" + mywebref.Timeout + ") (AuthenticationRequired: " + AuthenticationRequired + ")");
            }
            catch (global::System.Exception e)
            {
                // Logs the full exception text and rethrows it, so callers see the same exception
                // type, such as NoTransServerOnlineException, that the lookup raised.
                logEntry.Flush("FAILED to connect: " + e.ToString());
                throw e;
            }

            // Reached only after a successful connect. It also clears the Working state that
            // validateNodePrivate set before calling findAndConnectToNode.
            StateOfRequest = TransWrapper.RequestState.Pending;
        }

        /// <summary>
        /// Ensure that the service is ready to accept further commands
        /// <para>
        /// This method must be called by all functions which rely on webservices.
        /// This method will change the url if the current node does not respond.
        /// </para>
        /// </summary>        
        ///  <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.UnauthenticatedException">Raised when trying to re-authenticate but as not been authenticated previously OR when the server does not accepts the user anymore.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no transcription servers are available in cluster manager.</exception>
        private bool validateNode()
        {
            // Entry point for the wrappers. Whether node validation checks authentication follows
            // the AuthenticationRequired property.
            return validateNodePrivate(AuthenticationSuppression.SuppressionOff);
        }

        /// <summary>
        /// SuppressionOn turns off the authentication part of node validation. authenticateWS and
        /// authenticateExWS pass it so that checking the node before a login cannot lead back into
        /// reAuthenticate and loop.
        /// </summary>
        public enum AuthenticationSuppression
        {
            SuppressionOn,
            SuppressionOff
        }

        /// <summary>
        /// Returns whether the node is usable. It rejects a cancelled request, marks the state
        /// Working, then either reconnects (the proxy URL differs from PreferredUrl) or pings
        /// isNodeOnline on the current proxy. Example: instance A fails over and changes
        /// PreferredUrl; on instance B's next call its own URL differs, so it calls
        /// findAndConnectToNode, which probes the new node. Any exception that escapes sets Pending
        /// before being rethrown.
        /// </summary>
        private bool validateNodePrivate(TransWrapper.AuthenticationSuppression authenticationSupression)
        {
            // A local copy, so suppression affects only this call and leaves the
            // AuthenticationRequired property unchanged.
            bool isAuthenticationRequired = authenticationRequired;

            if (authenticationSupression == AuthenticationSuppression.SuppressionOn)
                isAuthenticationRequired = false;

            try
            {
                try
                {
                    // A request cancelled before its body began ends here. The outer catch sets
                    // Pending again so the next call is accepted.
                    if (StateOfRequest == TransWrapper.RequestState.Canceled)
                    {
                        throw new RequestCancelledException();
                    }

                    StateOfRequest = TransWrapper.RequestState.Working;

                    // AreUrlsEquivalent decides the match, so two URLs it treats as equivalent
                    // despite textual differences do not cause a reconnect.
                    if (!StringUtil.AreUrlsEquivalent(mywebref.Url, PreferredUrl))
                    {
                        return findAndConnectToNode(authenticationSupression);
                    }
                    else
                    {
                        // The ping goes through the same polled wait, but with resetRequestState
                        // false, so the state stays Working for the real request that follows.
                        IAsyncResult result = mywebref.BeginisNodeOnline(isAuthenticationRequired, null, null);
                        waitUntilRequestCompletes(false, result, "isNodeOnline");
                        // Raised before EndisNodeOnline, so subscribers are notified even when the
                        // node then answers false or the End call throws.
                        ConnectionToServerEstablishedArgs establishedArgs = new ConnectionToServerEstablishedArgs();
                        establishedArgs.serverFQDN = mywebref.Url;
                        OnConnectionToServerEstablished(establishedArgs);
                        // Returns the node's own answer. A false while authentication is required
                        // leads to re-authentication; it does not trigger failover.
                        bool isOnline = mywebref.EndisNodeOnline(result);
                        if (!isOnline && isAuthenticationRequired)
                        {
                            // With no stored Username this throws UnauthenticatedException instead
                            // of returning false.
                            return reAuthenticate();
                        }
                        return isOnline;
                    }
                }
                catch (SoapException e)
                {
                    // translateSoapException converts the fault into a library exception. An
                    // unauthenticated or disabled-server result leads to a fresh connect, which
                    // still probes PreferredUrl first and then re-authenticates if required.
                    try
                    {
                        global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                    }
                    catch (UnauthenticatedException unauth)
                    {
                        //The idea here is to reconnect to a node timing out - which is on the same location and therefore having a shared state for the authentication
                        return findAndConnectToNode(authenticationSupression);
                    }
                    catch (ServerDisabledException disabled)
                    {
                        return findAndConnectToNode(authenticationSupression);
                    }

                    // Reached only when translateSoapException returns without throwing. Any other
                    // exception type it raises goes to the outer catch, which resets the state.
                    return false;
                }
                catch (global::System.Net.WebException e)
                {
                    // A transport failure leads to one reconnect attempt. If that attempt returns
                    // true the call counts as validated; if it returns false, the original
                    // WebException is rethrown.
                    if (findAndConnectToNode(authenticationSupression))
                    {
                        //if the node was the preferred node and the preferred node was changed for a different one, the call was already done with the new node!
                        return true;
                    }
                    throw e;
                }
            }
            catch (global::System.Exception ex)
            {
                // Any failure leaves the wrapper Pending, which also clears a Canceled state, so
                // the next request is accepted.
                StateOfRequest = TransWrapper.RequestState.Pending;
                throw ex;
            }
        }

        /// <summary>
        /// Runs connect, then returns true without logging in when suppression is on or
        /// AuthenticationRequired is false, and otherwise returns reAuthenticate's result. If
        /// connect throws, its exception propagates and no value is returned.
        /// </summary>
        private bool findAndConnectToNode(TransWrapper.AuthenticationSuppression authenticationSupression)
        {
            //find another node
            connect();
            //if we are here, we have a new node connection OR we didnt need a new node.

            if (authenticationSupression == AuthenticationSuppression.SuppressionOn)
            {
                return true;
            }
            else if (AuthenticationRequired)
            {
                return reAuthenticate();
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Wraps the handle functionality. Uses default implementation of waiting.
        /// </summary>
        private void waitUntilRequestCompletes(IAsyncResult handle, string remoteMethod)
        {
            // Default used by the wrappers: after every request, whether it succeeded, failed or
            // was cancelled, the state goes back to Pending.
            waitUntilRequestCompletes(true, handle, remoteMethod);
        }

        /// <summary>
        /// Call this method to handle a getisNodeOnline that returned false.
        /// </summary>
        internal bool reAuthenticate()
        {
            Log.logEvent("isNodeOnline called but user is not authenticated");
            // Credentials are stored only after a successful authenticate, authenticateEx or
            // password change, and cleared after a rejected login. A rejected login earlier
            // therefore sends this method into the throwing branch.
            if (Username != null)
            {
                Log.logEvent("User was authenticated previously as " + Username + ", reauthenticating");
                // resetRequest false keeps the request that triggered re-authentication in
                // Working, so it can still be cancelled and then carries on after this login.
                bool val = authenticateWS(Username, Password, null, false);
                return val;
            }
            else
            {
                Log.logEvent("User has NOT been previously authenticated, cannot re-authenticate.");
                throw new UnauthenticatedException("Failed attempt to re-authenticate because the user has not been previously authenticated", null);
            }
        }

        /// <summary>
        /// wrap authentication for reautentication purpose.
        /// </summary>
        /// <param name="username">Username to connect with</param>
        /// <param name="password">Password to use</param>
        /// <param name="locale">Locale for error messages</param>
        /// <param name="resetRequest">_sometimes webrequest is reset, but sometimes we dont want such reset! If true the webRequest will be reset. Should be true only in 'authenticate' call</param>
        /// <returns>true of authentication succeeded</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        private bool authenticateWS(string username, string password, string locale, bool resetRequest)
        {
            try
            {
                Log.logEvent("Authenticating user as " + username + " to " + ServerUrl);
                // Suppressed validation still checks for cancellation and still fails over. It
                // pings with false and never calls reAuthenticate, which would lead back here.
                validateNodePrivate(AuthenticationSuppression.SuppressionOn);
                IAsyncResult result = mywebref.Beginauthenticate(username, password, locale, null, null);
                waitUntilRequestCompletes(resetRequest, result, "authenticate");
                bool authenticated = mywebref.Endauthenticate(result);
                // Stores credentials only on success. A rejected login erases earlier ones, so any
                // later automatic re-authentication throws UnauthenticatedException until the next
                // successful login.
                if (authenticated)
                {
                    Username = username;
                    Password = password;
                }
                else
                {
                    Username = null;
                    Password = null;
                }
                Log.logEvent("Authenticating successful: " + authenticated);
                return authenticated;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                // false here means translateSoapException returned without throwing, and the
                // stored credentials are left as they were.
                return false;
            }
        }

        /// <summary>
        /// Same flow as authenticateWS, but with the integer authenticateEx operation. A result
        /// above 0 counts as success and keeps the credentials; 0 or below clears them. Example: 5
        /// stores them, while 0 or -2 clears them. A translated fault that returns gives -1 and
        /// leaves the credentials untouched.
        /// </summary>
        private int authenticateExWS(string username, string password, string locale, bool resetRequest)
        {
            try
            {
                Log.logEvent("Authenticating user as " + username + " to " + ServerUrl);
                validateNodePrivate(AuthenticationSuppression.SuppressionOn);
                IAsyncResult result = mywebref.BeginauthenticateEx(username, password, locale, null, null);
                waitUntilRequestCompletes(resetRequest, result, "authenticate");
                int authenticated = mywebref.EndauthenticateEx(result);
                if (authenticated > 0)
                {
                    Username = username;
                    Password = password;
                }
                else
                {
                    Username = null;
                    Password = null;
                }
                Log.logEvent("Authenticating successful: " + authenticated);
                return authenticated;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        /// <summary>
        /// _for now, this function could be more generic. All webservice using macro-generated parameters could use this function.
        /// Replaces the default call to result.WaitOne
        /// <para>
        /// This function checks to see if the request is canceled and if it is canceled
        /// it cancels the request and raise an exception. 
        /// This means that only 'select' 'reserve' 'returnToPool' and 'reinject' can cancel our request
        /// Setting resetRequestState to false allows the cancellation setting to remain even after this call even succesfull.
        /// This is used in all webservices that takes the requestId in parameters - so no other request could be incoming.
        /// </para>
        /// </summary>
        /// <param name="resetRequestState">sets the state to 'pending' after completion if true</param>
        /// <param name="handle">async handle from webservice invokation.</param>
        /// <param name="remoteMethod">remote MethodName invocked.</param>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        /// <exception cref="System.Net.WebException">on error</exception>
        private void waitUntilRequestCompletes(bool resetRequestState, IAsyncResult handle, string remoteMethod)
        {
            // Set before waiting, so LastActivity tells when requests started, not when they
            // finished.
            lastActivity = System.DateTime.Now;
            System.DateTime start = System.DateTime.Now;

            LogEntry entry = Log.createLogEntry("Calling WS->" + remoteMethod + "...");
            try
            {
                // Polls instead of blocking once, so the deadline and cancellation are checked
                // about every 100 ms. Example: ServerTimeout 900000 gives up after 15 minutes, and
                // ServerTimeout 30000 after about 30 s, give or take one poll.
                while (!handle.IsCompleted)
                {
                    // ServerTimeout is read on every pass, so changing it during a wait moves the
                    // deadline. Compare returns a positive value once the current time is past
                    // start plus the timeout.
                    if (System.DateTime.Compare(System.DateTime.Now, start.AddMilliseconds((double)ServerTimeout)) > 0)
                    {
                        // Aborts mywebref, the main proxy, before throwing, so that its pending
                        // request is torn down rather than left running.
                        mywebref.Abort();
                        Log.logEvent("Request " + remoteMethod + " exceeded " + ServerTimeout + "ms.");
                        throw new ServerTimeoutException("Request " + remoteMethod + " exceeded " + ServerTimeout + "ms.", null);
                    }
                    // A cancelRequest from another thread is seen here. The proxy is aborted and
                    // RequestCancelledException is thrown to the wrapped call.
                    if (StateOfRequest == TransWrapper.RequestState.Canceled)
                    {
                        mywebref.Abort();
                        throw new RequestCancelledException();
                    }
                    // Returns after 100 ms or as soon as the handle is signalled, and the loop
                    // then checks IsCompleted again.
                    handle.AsyncWaitHandle.WaitOne(100, false);
                }
            }
            finally
            {
                // finally also runs after a timeout or a cancellation. With resetRequestState true
                // even a cancelled request ends Pending. With false, Canceled stays in place and
                // the caller's next validation reports it.
                if (resetRequestState)
                {
                    StateOfRequest = TransWrapper.RequestState.Pending;
                }
                entry.Flush("Complete");
            }
        }

        /// <summary>
        /// Authenticates the user and keeps the credentials for re-authentication.
        /// </summary>
        /// <returns>true if authentication succeed, false otherwise</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public bool Authenticate(string username, string password, string locale)
        {
            // resetRequest true returns the state to Pending after the login. The stored
            // credentials are replaced on success and cleared on rejection.
            return authenticateWS(username, password, locale, true);
        }

        public int AuthenticateEx(string username, string password, string locale)
        {
            // Integer variant; authenticateExWS decides from the sign of the result whether the
            // credentials are kept.
            return authenticateExWS(username, password, locale, true);
        }

        /// <summary>
        /// Returns the server's user id. 0 is also what a translated fault that returns produces.
        /// </summary>
        public int GetUserId()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetUserId(null, null);
                waitUntilRequestCompletes(result, "getUserId");
                int userId = mywebref.EndgetUserId(result);
                return userId;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return 0;
            }
        }

        /// <summary>
        /// get a user Account from the webservice.
        /// </summary>
        /// <returns>the user's account.</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public Account GetUserAccount()
        {
            try
            {
                // Validation may reconnect or re-authenticate before the request goes out. The
                // account therefore comes from whichever node PreferredUrl names at that moment.
                validateNode();
                IAsyncResult result = mywebref.BegingetUserAccount(null, null);
                waitUntilRequestCompletes(result, "getUserAccount");
                Account account = mywebref.EndgetUserAccount(result);
                return account;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Returns the proxy's string array as is, or null after a translated fault.
        /// </summary>
        public string[] GetAutomateTransAccounts()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetAutomateTransAccounts(null, null);
                waitUntilRequestCompletes(result, "getAutomateTransAccounts");
                string[] automateAccounts = mywebref.EndgetAutomateTransAccounts(result);
                return automateAccounts;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// get list of account relationships available to the user.
        /// </summary>
        /// <returns>
        /// list of account relationships
        /// </returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public UserRelationships GetUserRelationships()
        {
            try
            {
                validateNode();
                // Calls the Ex operation. The log label spells RelationShips with a capital S,
                // which only matters when searching logs.
                IAsyncResult result = mywebref.BegingetUserRelationshipsEx(null, null);
                waitUntilRequestCompletes(result, "getUserRelationShipsEx");
                UserRelationships relationships = mywebref.EndgetUserRelationshipsEx(result);
                return relationships;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Numeric codes grouped by name prefix for physician role, document format and
        /// productivity grouping. They are static fields rather than const, so they are read at run
        /// time.
        /// </summary>
        public static int PHYSICIAN_BOTH = 0;
        public static int PHYSICIAN_DICTATING = 1;
        public static int PHYSICIAN_REFERRING = 2;

        public static int DOCUMENT_FORMAT_WORD = 0;
        public static int DOCUMENT_FORMAT_HTML = 8;

        public static int MYPRODUCTIVITY_GROUP_BY_WORKTYPE = 0;
        public static int MYPRODUCTIVITY_GROUP_BY_TRANSCRIPTIONIST = 1;
        public static int MYPRODUCTIVITY_GROUP_BY_MD = 2;
        public static int MYPRODUCTIVITY_GROUP_BY_TRANSNOWORKTYPE = 3;
        public static int MYPRODUCTIVITY_GROUP_BY_MDNOWORKTYPE = 4;

        /// <summary>
        /// Process orders cancellation
        /// </summary>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public OrderEx[] ProcessCancelOrder(OrderEx orderEx)
        {
            try
            {
                validateNode();

                // Sends one order and returns the array of orders the server answers with, or null
                // after a translated fault.
                IAsyncResult result = mywebref.BeginprocessCancelOrder(orderEx, null, null);
                waitUntilRequestCompletes(result, "processCancelOrder");

                OrderEx[] val = mywebref.EndprocessCancelOrder(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Same shape as GetUserRelationships, but calls the refresh operation, so the server is
        /// asked to rebuild the relationships before returning them.
        /// </summary>
        public UserRelationships RefreshUserRelationships()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BeginrefreshUserRelationshipsEx(null, null);
                waitUntilRequestCompletes(result, "refreshUserRelationShipsEx");
                return mywebref.EndrefreshUserRelationshipsEx(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Search accounts.
        /// </summary>
        /// <param name="accountSearchCriteria"></param>
        /// <returns></returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public ArrayList SearchAccounts(AccountSearchCriteria accountSearchCriteria)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BeginsearchAccounts(accountSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "searchAccounts");
                Account[] val = mywebref.EndsearchAccounts(result);
                // Copies the returned Account[] into an untyped ArrayList. A null array from the
                // proxy would make AddRange throw ArgumentNullException.
                ArrayList accounts = new ArrayList();
                accounts.AddRange(val);
                return accounts;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Returns the account object the server sends back, not the argument, so fields filled by
        /// the server appear only in the result.
        /// </summary>
        public Account CreateAccount(Account account)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegincreateAccount(account, null, null);
                waitUntilRequestCompletes(result, "createAccount");
                return mywebref.EndcreateAccount(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Void wrapper: success can be seen only from the absence of an exception.
        /// </summary>
        public void CreateReferringAccountAssociation(Account account, AccountRouting[] accountRouting)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegincreateReferringAccountAssociation(account, accountRouting, null, null);
                waitUntilRequestCompletes(result, "createReferringAccountAssociation");
                mywebref.EndcreateReferringAccountAssociation(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }

        /// <summary>
        /// change the password of the user.
        /// <para>
        /// If the request succeeds, the stored credentials are updated with the new password.
        /// </para>
        /// </summary>
        /// <param name="username"></param>
        /// <param name="currentPassword"></param>
        /// <param name="newPassword"></param>
        /// <returns></returns>        
        public bool ChangePassword(string username, string currentPassword, string newPassword)
        {
            // Starts false, so a translated fault that returns reports the change as failed.
            bool returnValue = false;
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BeginchangePassword(username, currentPassword, newPassword, null, null);
                waitUntilRequestCompletes(result, "changePassword");
                returnValue = mywebref.EndchangePassword(result);
                // A false result leaves the old stored password in place. Storing the new one on
                // success keeps later automatic re-authentication working.
                if (returnValue)
                {
                    Username = username;
                    Password = newPassword;
                }
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
            return returnValue;
        }

        /// <summary>
        /// change the password of the account.
        /// <para>
        /// If the request succeeds, the stored credentials are updated with the new password.
        /// </para>
        /// </summary>
        /// <param name="account"></param>
        /// <param name="newPassword"></param>
        /// <returns></returns>        
        public bool ChangePasswordEx(Account account, string newPassword)
        {
            bool returnValue = false;
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BeginchangePasswordEx(account, newPassword, null, null);
                waitUntilRequestCompletes(result, "changePassword");
                returnValue = mywebref.EndchangePassword(result);
                if (returnValue)
                {
                    // The user name comes from the account object, so after this call
                    // re-authentication uses that account's name, even if a different user was
                    // stored before.
                    Username = account.username;
                    Password = newPassword;
                }
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the proxy's PreferredRule[] as is, or null after a translated fault.
        /// </summary>
        public PreferredRule[] GetUserPreferredRules()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetUserPreferredRules(null, null);
                waitUntilRequestCompletes(result, "getUserPreferredRules");
                return mywebref.EndgetUserPreferredRules(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// 'Intercept' function that returns a Voice structure converted to SuperVoice.
        /// </summary>
        /// <returns>List of SuperVoice</returns>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public KeyedList GetVoices(string lastModifiedVoiceDateTime)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetVoices(lastModifiedVoiceDateTime, null, null);
                waitUntilRequestCompletes(result, "getVoices");
                Voice[] objects = mywebref.EndgetVoices(result);
                // Each SuperVoice is keyed by its voiceId. An empty array gives an empty
                // KeyedList, while a null array would throw NullReferenceException at
                // objects.Length.
                KeyedList voices = new KeyedList();
                for (int i = 0; i < objects.Length; i++)
                {
                    voices.Add(objects[i].voiceId, new SuperVoice(objects[i]));
                }
                return voices;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Returns the number of voices GetVoices would return.
        /// </summary>
        /// <returns>number of voices</returns>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        ///  <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public int GetVoicesCount(string lastModifiedVoiceDateTime)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetVoicesCount(lastModifiedVoiceDateTime, null, null);
                waitUntilRequestCompletes(result, "getVoicesCount");
                // The count comes from its own remote call, so it can differ from a later
                // GetVoices result if voices change in between.
                int objects = mywebref.EndgetVoicesCount(result);
                return objects;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return 0;
            }
        }

        /// <summary>
        /// 'Intercept' function that returns a Voice structure converted to SuperVoice.
        /// </summary>
        /// <returns>List of SuperVoice</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public KeyedList GetRevokedVoices(string lastRevokedDateTime)
        {
            try
            {
                validateNode();
                // Uses the since-last-revoked-date operation. Keying and SuperVoice conversion
                // match GetVoices; the log label names the operation differently.
                IAsyncResult result = mywebref.BegingetVoicesSinceLastRevokedDate(lastRevokedDateTime, null, null);
                waitUntilRequestCompletes(result, "getVoicesFromLastRevokedDate");
                Voice[] objects = mywebref.EndgetVoicesSinceLastRevokedDate(result);
                KeyedList voices = new KeyedList();
                for (int i = 0; i < objects.Length; i++)
                {
                    voices.Add(objects[i].voiceId, new SuperVoice(objects[i]));
                }
                return voices;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns>List of SuperVoice</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public KeyedList GetVoicesForVoiceWorktypes(VoiceWorktype[] voiceWorktypes)
        {
            try
            {
                validateNode();
                // The server filters by the given worktypes. Keying and conversion match
                // GetVoices.
                IAsyncResult result = mywebref.BegingetVoicesForVoiceWorktypes(voiceWorktypes, null, null);
                waitUntilRequestCompletes(result, "getVoicesForVoiceWorktypes");
                Voice[] objects = mywebref.EndgetVoicesForVoiceWorktypes(result);
                KeyedList voices = new KeyedList();
                for (int i = 0; i < objects.Length; i++)
                {
                    voices.Add(objects[i].voiceId, new SuperVoice(objects[i]));
                }
                return voices;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns>number of voices for the given worktypes</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public int GetVoicesForVoiceWorktypesCount(VoiceWorktype[] voiceWorktypes)
        {
            try
            {
                validateNode();
                // Count counterpart of GetVoicesForVoiceWorktypes, with 0 after a translated
                // fault.
                IAsyncResult result = mywebref.BegingetVoicesForVoiceWorktypesCount(voiceWorktypes, null, null);
                waitUntilRequestCompletes(result, "getVoicesForVoiceWorktypesCount");
                int objects = mywebref.EndgetVoicesForVoiceWorktypesCount(result);
                return objects;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return 0;
            }
        }

        /// <summary>
        ///  get voice file from transcription server.
        /// <para>
        /// byte[] is not directly retrievable as it is, because soap is limited to 64k, so I use the VoiceFile type 
        /// </para>
        /// </summary>
        /// <param name="voice">id is important, should be valid (ie returned by an API call)</param>
        /// <returns>audio byte array in VoiceFile</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public VoiceFile GetVoiceFile(Voice voice)
        {
            try
            {
                validateNode();
                // Passes the whole Voice object; the returned VoiceFile carries the audio bytes.
                IAsyncResult result = mywebref.BegingetVoiceFile(voice, null, null);
                waitUntilRequestCompletes(result, "getVoiceFile");
                return mywebref.EndgetVoiceFile(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// Select a voice as working on that node.
        /// <para>
        /// A paramater for 'selector' should not be necessary: if a 'select' does not conclude, it is possible to make a 
        /// 'release' anyway (the extention check should be retired) - EXCEPT if the 'release' IS made by a transcriptionist 
        /// other than the one selecting ; this case might be valid if the selecting transcriptionist does not release its 
        /// null voice due to external conditions - ie crash, abrupt disconnection.
        /// </para>
        /// </summary>
        /// <param name="voice">Voice to select - always array</param>
        /// <returns></returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public VoiceRequestStatus[] SelectVoice(Voice[] voice)
        {
            try
            {
                validateNode();
                // A cancelRequest during this wait aborts the proxy and throws
                // RequestCancelledException instead of returning statuses.
                IAsyncResult result = mywebref.BeginselectVoice(voice, null, null);
                waitUntilRequestCompletes(result, "selectVoice");
                return mywebref.EndselectVoice(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// make reservation
        /// </summary>
        /// <param name="voice">voice to reserve</param>
        /// <param name="destinationId">define the status which will be set to the voice (see voice status for more info)</param>
        /// <returns></returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public VoiceRequestStatus[] ReserveVoice(Voice[] voice, int destinationId)
        {
            try
            {
                validateNode();
                // destinationId is passed to the server unchanged, and the status array comes back
                // as the server reports it.
                IAsyncResult result = mywebref.BeginreserveVoice(voice, destinationId, null, null);
                waitUntilRequestCompletes(result, "reserveVoice");
                return mywebref.EndreserveVoice(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="voice">id is needed for the voice</param>
        /// <returns>
        ///     voice.voiceId
        ///     voice.completionCode
        /// </returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public VoiceRequestStatus[] ReturnToPool(Voice[] voice)
        {
            try
            {
                validateNode();
                // After a translated fault this returns null, not an empty array, so callers must
                // test for null before iterating.
                IAsyncResult result = mywebref.BeginreturnToPool(voice, null, null);
                waitUntilRequestCompletes(result, "returnToPool");
                return mywebref.EndreturnToPool(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public VoiceRequestStatus[] CompleteVoice(Voice[] voice)
        {
            try
            {
                validateNode();
                // Sends the voices to completeVoice and returns the per-request statuses from the
                // server.
                IAsyncResult result = mywebref.BegincompleteVoice(voice, null, null);
                waitUntilRequestCompletes(result, "completeVoice");
                return mywebref.EndcompleteVoice(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public VoiceRequestStatus[] SendVoiceToQA(Voice[] voice)
        {
            try
            {
                validateNode();
                // Maps to the proxy's putVoiceinQA operation, while the log label reads
                // SendVoiceToQA.
                IAsyncResult result = mywebref.BeginputVoiceinQA(voice, null, null);
                waitUntilRequestCompletes(result, "SendVoiceToQA");
                return mywebref.EndputVoiceinQA(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }


        public VoiceRequestStatus[] SuspendVoice(Voice[] voice)
        {
            try
            {
                validateNode();
                // Suspends the given voices and returns the server's statuses, or null after a
                // translated fault.
                IAsyncResult result = mywebref.BeginsuspendVoice(voice, null, null);
                waitUntilRequestCompletes(result, "suspendVoice");
                return mywebref.EndsuspendVoice(result);

            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public QAReviewer[] GetManagedQAReviewers()
        {
            try
            {
                validateNode();
                // Sends no filter, so which reviewers come back depends on the authenticated
                // session.
                IAsyncResult result = mywebref.BegingetManagedQAReviewers(null, null);
                waitUntilRequestCompletes(result, "getManagedQAReviewers");
                return mywebref.EndgetManagedQAReviewers(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public QAReviewer[] GetQAReviewers(TransAccount transAccount)
        {
            try
            {
                validateNode();
                // Passes the TransAccount object to getQAReviewers and returns the reviewer array
                // as is.
                IAsyncResult result = mywebref.BegingetQAReviewers(transAccount, null, null);
                waitUntilRequestCompletes(result, "getQAReviewers");
                return mywebref.EndgetQAReviewers(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList SearchReportsEx(ReportSearchCriteria reportSearchCriteria)
        {
            try
            {
                validateNode();
                // Calls tt2SearchReportsEx and wraps the Report[] in an ArrayList; a null array
                // would make AddRange throw.
                IAsyncResult result = mywebref.Begintt2SearchReportsEx(reportSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "tt2SearchReportsEx");
                Report[] val = mywebref.Endtt2SearchReportsEx(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public int ReturnToQAPool(ReportEx report)
        {
            try
            {
                validateNode();
                // Returns -1 after a translated fault; any other value comes straight from the
                // server.
                IAsyncResult result = mywebref.BeginReturnToQAPool(report, null, null);
                waitUntilRequestCompletes(result, "ReturnToQAPool");
                return mywebref.EndReturnToQAPool(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public VoiceRequestStatus[] IncompleteVoice(Voice[] voice, int destinationId, VoiceNote voiceNote)
        {
            try
            {
                validateNode();
                // Sends the destination and the note together with the voices in a single request.
                IAsyncResult result = mywebref.BeginincompleteVoice(voice, destinationId, voiceNote, null, null);
                waitUntilRequestCompletes(result, "incompleteVoice");
                return mywebref.EndincompleteVoice(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public VoiceRequestStatus[] UpdateVoices(Voice[] voice, string newVoiceWorktype, string newPhysicianId, string newPriority, string newMrn)
        {
            try
            {
                validateNode();
                // The four new values are forwarded as strings exactly as given, so any meaning of
                // empty or null is decided by the server.
                IAsyncResult result = mywebref.BeginupdateVoices(voice, newVoiceWorktype, newPhysicianId, newPriority, newMrn, null, null);
                waitUntilRequestCompletes(result, "updateVoices");
                return mywebref.EndupdateVoices(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public VoiceRequestStatus[] ReturnToTelsarix(Voice[] voice)
        {
            try
            {
                validateNode();
                // Sends the voices to returnToTelsarix and returns the server's statuses.
                IAsyncResult result = mywebref.BeginreturnToTelsarix(voice, null, null);
                waitUntilRequestCompletes(result, "returnToTelsarix");
                return mywebref.EndreturnToTelsarix(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public VoiceNote InsertVoiceNote(Voice voice, VoiceNote voiceNote)
        {
            try
            {
                validateNode();

                // Returns the note as the server stored it, rather than the argument.
                IAsyncResult result = mywebref.BegininsertVoiceNote(voice, voiceNote, null, null);
                waitUntilRequestCompletes(result, "insertVoiceNote");

                VoiceNote returnNote = mywebref.EndinsertVoiceNote(result);

                return returnNote;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }

        }

        public Voice GetVoiceNotesAndHistory(Voice voice)
        {
            try
            {
                validateNode();
                // Returns a Voice filled in by the server with notes and history, not the
                // argument.
                IAsyncResult result = mywebref.BegingetVoiceNotesAndHistory(voice, null, null);
                waitUntilRequestCompletes(result, "getVoiceNotesAndHistory");
                Voice returnVoice = mywebref.EndgetVoiceNotesAndHistory(result);
                return returnVoice;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Voice[] SearchVoices(VoiceSearchCriteria voiceSearchCriteria)
        {
            try
            {
                validateNode();
                // Returns the raw Voice[] with no SuperVoice conversion, unlike GetVoices.
                IAsyncResult result = mywebref.BeginsearchVoices(voiceSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "searchVoices");
                return mywebref.EndsearchVoices(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// get a voice with extension data from SP.
        /// </summary>
        /// <param name="voiceId">VoiceId of the voice to get. </param>
        /// <returns></returns>        
        public Voice GetVoice(int voiceId)
        {
            try
            {
                validateNode();
                // Looks up the voice by numeric id alone.
                IAsyncResult result = mywebref.BegingetVoice(voiceId, null, null);
                waitUntilRequestCompletes(result, "getVoice");
                return mywebref.EndgetVoice(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public VoiceWorktype[] GetManagedVoiceWorktypeDelayedStats()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetManagedVoiceWorktypesDelayedStats(null, null);
                // The log label uses the singular name, while the proxy operation is
                // getManagedVoiceWorktypesDelayedStats.
                waitUntilRequestCompletes(result, "GetManagedVoiceWorktypeDelayedStats");
                return mywebref.EndgetManagedVoiceWorktypesDelayedStats(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// This is the first step of a workflow because we cannot have a user control in the framework.
        /// </summary>
        /// <returns> returns a KeyedList of SuperReport.</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public KeyedList getRejectedReports()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetRejectedReportsEx(null, null);
                waitUntilRequestCompletes(result, "getRejectedReportsEx");
                Report[] val = mywebref.EndgetRejectedReportsEx(result);
                // Each SuperReport is keyed by r.transAccount + r.id. A null array from the proxy
                // would throw at the foreach.
                KeyedList retVal = new KeyedList();
                foreach (Report r in val)
                {
                    retVal.Add(r.transAccount + r.id, new SuperReport(r));
                }
                return retVal;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns>the amount of reports it would take to fill getRejectedReports()</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public int getRejectedReportsCount()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetRejectedReportsExCount(null, null);
                waitUntilRequestCompletes(result, "getRejectedReportsExCount");
                // Count counterpart of getRejectedReports, using its own remote call; 0 after a
                // translated fault.
                int val = mywebref.EndgetRejectedReportsExCount(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return 0;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns>KeyedList of SuperReport</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public KeyedList getQAReports()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetQAReports(null, null);
                waitUntilRequestCompletes(result, "QAReports");
                // Same keying and SuperReport wrapping as getRejectedReports.
                Report[] val = mywebref.EndgetQAReports(result);
                KeyedList retVal = new KeyedList();
                foreach (ReportEx r in val)
                {
                    retVal.Add(r.transAccount + r.id, new SuperReport(r));
                }
                return retVal;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public int getQAReportsCount()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetQAReportsCount(null, null);
                waitUntilRequestCompletes(result, "QAReportsCount");
                // Count counterpart of getQAReports; 0 after a translated fault.
                int val = mywebref.EndgetQAReportsCount(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return 0;
            }
        }

        public KeyedList getQAManagementReports()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetQAManagementReports(null, null);
                waitUntilRequestCompletes(result, "QAManagementReports");
                // Same keying and SuperReport wrapping as getQAReports, for the management
                // operation.
                Report[] val = mywebref.EndgetQAManagementReports(result);
                KeyedList retVal = new KeyedList();
                foreach (ReportEx r in val)
                {
                    retVal.Add(r.transAccount + r.id, new SuperReport(r));
                }
                return retVal;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public int getQAManagementReportsCount()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetQAManagementReportsCount(null, null);
                waitUntilRequestCompletes(result, "QAManagementReportsCount");
                // Count counterpart of getQAManagementReports; 0 after a translated fault.
                int val = mywebref.EndgetQAManagementReportsCount(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return 0;
            }
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns>list of Report</returns>
        /// <exception cref="IxneLia.SharedCodeCS.Util.NoTransServerOnlineException">Raised when no server are available.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.ServerTimeoutException">Raised when server takes too long to respond.</exception>
        /// <exception cref="IxneLia.SharedCodeCS.Util.RequestCancelledException">Raised when trying to invoke a method while the previous request has been cancelled.</exception>
        public ArrayList searchReports(ReportSearchCriteria reportSearchCriteria)
        {
            try
            {
                validateNode();
                // Uses the non-Ex tt2SearchReports operation; SearchReportsEx takes the same
                // criteria type and calls the Ex one.
                IAsyncResult result = mywebref.Begintt2SearchReports(reportSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "searchReports");
                Report[] val = mywebref.Endtt2SearchReports(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList getReportsByVoiceId(string voiceId)
        {
            try
            {
                validateNode();
                // voiceId is passed as a string. The log label calls the operation
                // getReportsByDictationId.
                IAsyncResult result = mywebref.BegingetReportsByVoiceId(voiceId, null, null);
                waitUntilRequestCompletes(result, "getReportsByDictationId");
                Report[] val = mywebref.EndgetReportsByVoiceId(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList getReportsExVoiceIdWithAllStatus(string voiceId)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetReportsExByVoiceIdWithAllStatus(voiceId, null, null);
                waitUntilRequestCompletes(result, "getReportsExByVoiceIdWithAllStatus");
                // Returns ReportEx items of every status, wrapped in an ArrayList.
                ReportEx[] val = mywebref.EndgetReportsExByVoiceIdWithAllStatus(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Report getReportInformation(Report report)
        {
            try
            {
                validateNode();
                // Sends the object produced by SuperReport.CloneReport instead of the caller's
                // instance, and returns the Report the server sends back.
                Report returnReport = SuperReport.CloneReport(report);
                IAsyncResult result = mywebref.BegingetReportInformation(returnReport, null, null);
                waitUntilRequestCompletes(result, "getReportInformation");
                return mywebref.EndgetReportInformation(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ReportEx getReportInformationEx(ReportEx report)
        {
            try
            {
                validateNode();
                // Same as getReportInformation, but with CloneReportEx and the Ex operation.
                ReportEx returnReport = SuperReport.CloneReportEx(report);
                IAsyncResult result = mywebref.BegingetReportInformationEx(returnReport, null, null);
                waitUntilRequestCompletes(result, "getReportInformationEx");
                return mywebref.EndgetReportInformationEx(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public int submitReportforQA(ReportEx report, byte[] bytes, int QAUser)
        {
            try
            {
                validateNode();

                // Calls the same submitReportForReviewEx operation, with the same arguments, as
                // submitReporttoQAReviewer.
                IAsyncResult result = mywebref.BeginsubmitReportForReviewEx(report, bytes, QAUser, null, null);
                waitUntilRequestCompletes(result, "BeginsubmitReportForReviewEx");
                int val = mywebref.EndsubmitReportForReviewEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int SendQAReviewerForRejectReport(ReportEx report, int QAUser)
        {
            try
            {
                validateNode();

                // Uses SendReportForReview, which takes the report and QA user but no report
                // bytes.
                IAsyncResult result = mywebref.BeginSendReportForReview(report, QAUser, null, null);
                waitUntilRequestCompletes(result, "SendQAReviewer");
                int val = mywebref.EndSendReportForReview(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int submitReportComplete(ReportEx report, byte[] bytes)
        {
            try
            {
                validateNode();
                // Uploads the bytes with the report; the server's int is returned, or -1 after a
                // translated fault.
                IAsyncResult result = mywebref.BeginsubmitReportCompleteEx(report, bytes, null, null);
                waitUntilRequestCompletes(result, "submitReportCompleteEx");
                int val = mywebref.EndsubmitReportCompleteEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);

                return -1;
            }
        }


        public int submitReportCompleteWithScorecard(ReportEx report, byte[] bytes, ScoreCard scoreCard)
        {
            try
            {
                validateNode();
                // Like submitReportComplete, with a score card sent in the same request.
                IAsyncResult result = mywebref.BeginsubmitReportCompleteWithScoreCardEx(report, bytes, scoreCard, null, null);
                waitUntilRequestCompletes(result, "submitReportCompleteWithScoreCardEx");
                int val = mywebref.EndsubmitReportCompleteWithScoreCardEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);

                return -1;
            }
        }

        public int submitReportInCompleteWithScorecard(ReportEx report, byte[] bytes, ScoreCard scoreCard)
        {
            try
            {
                validateNode();
                // Scored counterpart of submitReportInComplete, sending bytes and score card
                // together.
                IAsyncResult result = mywebref.BeginsubmitReportInCompleteWithScoreCardEx(report, bytes, scoreCard, null, null);
                waitUntilRequestCompletes(result, "submitReportInCompleteWithScoreCardEx");
                int val = mywebref.EndsubmitReportInCompleteWithScoreCardEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);

                return -1;
            }
        }

        public int sendReportComplete(ReportEx report)
        {
            try
            {
                validateNode();
                // Completes the report without uploading bytes; submitReportComplete is the
                // variant that sends content.
                IAsyncResult result = mywebref.BegincompleteReportEx(report, null, null);
                waitUntilRequestCompletes(result, "completeReportEx");
                int val = mywebref.EndcompleteReportEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int submitReportInComplete(ReportEx report, byte[] bytes)
        {
            try
            {
                validateNode();
                // Uploads bytes and marks the report incomplete in one call; -1 after a translated
                // fault.
                IAsyncResult result = mywebref.BeginsubmitReportInCompleteEx(report, bytes, null, null);
                waitUntilRequestCompletes(result, "submitReportInCompleteEx");
                int val = mywebref.EndsubmitReportInCompleteEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int sendReportInComplete(ReportEx report)
        {
            try
            {
                validateNode();
                // Byte-less counterpart of submitReportInComplete, calling IncompleteReportEx.
                IAsyncResult result = mywebref.BeginIncompleteReportEx(report, null, null);
                waitUntilRequestCompletes(result, "IncompleteReportEx");
                int val = mywebref.EndIncompleteReportEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int submitReporttoMT(ReportEx report, byte[] bytes)
        {
            try
            {
                validateNode();

                // Uploads the bytes with submitReportToTranscriptionist; sendReporttoMT sends the
                // report without bytes.
                IAsyncResult result = mywebref.BeginsubmitReportToTranscriptionist(report, bytes, null, null);
                waitUntilRequestCompletes(result, "BeginsubmitReportToTranscriptionist");
                int val = mywebref.EndsubmitReportToTranscriptionist(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int sendReporttoMT(ReportEx report)
        {
            try
            {
                validateNode();

                // Sends only the report to sendReportToTranscriptionist and returns the server's
                // int.
                IAsyncResult result = mywebref.BeginsendReportToTranscriptionist(report, null, null);
                waitUntilRequestCompletes(result, "sendReportToTranscriptionist");
                int val = mywebref.EndsendReportToTranscriptionist(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }
        public int submitReporttoQAReviewer(ReportEx report, byte[] bytes, int qaUser)
        {
            try
            {
                validateNode();

                // Same remote operation, arguments and log label as submitReportforQA.
                IAsyncResult result = mywebref.BeginsubmitReportForReviewEx(report, bytes, qaUser, null, null);
                waitUntilRequestCompletes(result, "BeginsubmitReportForReviewEx");
                int val = mywebref.EndsubmitReportForReviewEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int submitReporttoQAReviewerWithoutScore(ReportEx report, byte[] bytes, int qaUser)
        {
            try
            {
                validateNode();

                // Calls the review operation that takes no score card; -1 after a translated
                // fault.
                IAsyncResult result = mywebref.BeginsubmitReportForReviewWithoutScoreCardEx(report, bytes, qaUser, null, null);
                waitUntilRequestCompletes(result, "BeginsubmitReportForReviewWithoutScoreCardEx");
                int val = mywebref.EndsubmitReportForReviewWithoutScoreCardEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int submitReporttoQAReviewerWithScore(ReportEx report, byte[] bytes, int qaUser, ScoreCard scoreCard)
        {
            try
            {
                validateNode();

                // Calls the review operation that also carries a score card.
                IAsyncResult result = mywebref.BeginsubmitReportForReviewWithScoreCardEx(report, bytes, qaUser, scoreCard, null, null);
                waitUntilRequestCompletes(result, "submitReportForReviewWithScoreCardEx");
                int val = mywebref.EndsubmitReportForReviewWithScoreCardEx(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int selectReportForQA(ReportEx report, int qaUser)
        {
            try
            {
                validateNode();
                // Sends the report and QA user id to selectReportForQa; -1 after a translated
                // fault.
                IAsyncResult result = mywebref.BeginselectReportForQa(report, qaUser, null, null);
                waitUntilRequestCompletes(result, "selectReportForQa");
                int val = mywebref.EndselectReportForQa(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public int reserveForQA(ReportEx report, int qaUser)
        {
            try
            {
                validateNode();
                // Calls ReserveForQAUser with the report and QA user id.
                IAsyncResult result = mywebref.BeginReserveForQAUser(report, qaUser, null, null);
                waitUntilRequestCompletes(result, "ReserveForQAUser");
                int val = mywebref.EndReserveForQAUser(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return -1;
            }
        }

        public byte[] getReportFile(int reportId, string transAccount, int reportType)
        {
            try
            {
                validateNode();
                // reportId, transAccount and reportType are forwarded as given, and the file comes
                // back as one byte array in a single SOAP response.
                IAsyncResult result = mywebref.BegingetReportFile(reportId, transAccount, reportType, null, null);
                waitUntilRequestCompletes(result, "getReportFile");
                return mywebref.EndgetReportFile(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ReportNote InsertReportNote(Report report, ReportNote reportNote)
        {
            try
            {
                validateNode();

                // Returns the note as stored by the server. InsertReportNoteEx adds a privacy
                // level.
                IAsyncResult result = mywebref.BegininsertReportNote(report, reportNote, null, null);
                waitUntilRequestCompletes(result, "insertReportNote");

                ReportNote returnNote = mywebref.EndinsertReportNote(result);

                return returnNote;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }

        }

        public ReportNote InsertReportNoteEx(Report report, ReportNote reportNote, int privacyLevel)
        {
            try
            {
                validateNode();

                // privacyLevel is forwarded unchanged to insertReportNoteEx.
                IAsyncResult result = mywebref.BegininsertReportNoteEx(report, reportNote, privacyLevel, null, null);
                waitUntilRequestCompletes(result, "insertReportNoteEx");

                ReportNote returnNote = mywebref.EndinsertReportNoteEx(result);

                return returnNote;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }

        }

        public void PurgeTransThread(Report report)
        {
            try
            {
                validateNode();
                // Void wrapper around purgeTransThread; success shows only as the absence of an
                // exception.
                IAsyncResult result = mywebref.BeginpurgeTransThread(report, null, null);
                waitUntilRequestCompletes(result, "purgeTransThread");
                mywebref.EndpurgeTransThread(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }

        public ArrayList getPatientReports(Patient[] patients)
        {
            try
            {
                validateNode();
                // Sends the whole patient array in one request and wraps the returned Report[] in
                // an ArrayList.
                IAsyncResult result = mywebref.BegingetPatientReports(patients, null, null);
                waitUntilRequestCompletes(result, "getPatientReports");
                Report[] val = mywebref.EndgetPatientReports(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public string searchByTag(string tag)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BeginsearchByTag(tag, null, null);
                waitUntilRequestCompletes(result, "searchByTag");
                // Returns the server's string as is, or null after a translated fault.
                string val = mywebref.EndsearchByTag(result);

                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList getPatientReportsWithAllStatus(Patient[] patients)
        {
            try
            {
                validateNode();
                // Like getPatientReports, but includes reports of every status and returns
                // ReportEx items.
                IAsyncResult result = mywebref.BegingetPatientReportsWithAllStatus(patients, null, null);
                waitUntilRequestCompletes(result, "getPatientReportsWithAllStatus");
                ReportEx[] val = mywebref.EndgetPatientReportsWithAllStatus(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public void RejectReport(Report report, string reason)
        {
            try
            {
                validateNode();
                // Void; the reason string is sent together with the report in RejectReportEx.
                IAsyncResult result = mywebref.BeginRejectReportEx(report, reason, null, null);
                waitUntilRequestCompletes(result, "RejectReportEx");
                mywebref.EndRejectReportEx(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }

        public ArrayList getRoutingSlips(Report report)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetRoutingSlips(report, null, null);
                waitUntilRequestCompletes(result, "getRoutingSlips");
                // Wraps the RoutingSlip[] in an ArrayList; a null array would make AddRange throw.
                RoutingSlip[] returnObj = mywebref.EndgetRoutingSlips(result);
                ArrayList a = new ArrayList();
                a.AddRange(returnObj);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList GetRecentRefPhysiciansforPatient(Patient patient)
        {
            try
            {
                validateNode();
                // The log label lookupRecentRefPhys differs from the proxy operation
                // getReferringPhysiciansForPatient.
                IAsyncResult result = mywebref.BegingetReferringPhysiciansForPatient(patient, null, null);
                waitUntilRequestCompletes(result, "lookupRecentRefPhys");
                Physician[] val = mywebref.EndgetReferringPhysiciansForPatient(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList SearchPhysicians(PhysicianSearchCriteria physicianSearchCriteria)
        {
            try
            {
                validateNode();
                // Wraps the returned Physician[] in an ArrayList, logged as lookupPhysicians.
                IAsyncResult result = mywebref.BeginsearchPhysicians(physicianSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "lookupPhysicians");
                Physician[] val = mywebref.EndsearchPhysicians(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Physician GetPhysicianFromExternalId(string externalUserId, string externalSystemName)
        {
            try
            {
                validateNode();
                // Looks up by the pair of external user id and external system name.
                IAsyncResult result = mywebref.BegingetPhysicianFromExternalId(externalUserId, externalSystemName, null, null);
                waitUntilRequestCompletes(result, "getPhysicianFromExternalId");
                Physician val = mywebref.EndgetPhysicianFromExternalId(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList SearchReportWorktypes(ReportWorktypeSearchCriteria reportWorktypeSearchCriteria)
        {
            try
            {
                validateNode();
                // Wraps the ReportWorktype[] in an ArrayList, logged as lookupWorktypes.
                IAsyncResult result = mywebref.BeginsearchReportWorktype(reportWorktypeSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "lookupWorktypes");
                ReportWorktype[] val = mywebref.EndsearchReportWorktype(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Transcriptionist[] GetTranscriptionistsThatCanTranscribe(VoiceWorktype voiceWorktype)
        {
            try
            {
                validateNode();
                // The proxy operation name is singular (getTranscriptionistThatCanTranscribe),
                // while the wrapper and log label are plural.
                IAsyncResult result = mywebref.BegingetTranscriptionistThatCanTranscribe(voiceWorktype, null, null);
                waitUntilRequestCompletes(result, "getTranscriptionistsThatCanTranscribe");
                Transcriptionist[] transcriptionists = mywebref.EndgetTranscriptionistThatCanTranscribe(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Transcriptionist[] GetManagedTranscriptionists()
        {
            try
            {
                validateNode();
                // Returns the managed transcriptionist array as is, or null after a translated
                // fault.
                IAsyncResult result = mywebref.BegingetManagedTranscriptionists(null, null);
                waitUntilRequestCompletes(result, "getManagedTranscriptionists");
                Transcriptionist[] transcriptionists = mywebref.EndgetManagedTranscriptionists(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Transcriptionist[] GetManagedTranscriptionistsEx()
        {
            try
            {
                validateNode();
                // Ex variant of GetManagedTranscriptionists, calling its own operation.
                IAsyncResult result = mywebref.BegingetManagedTranscriptionistsEx(null, null);
                waitUntilRequestCompletes(result, "getManagedTranscriptionistsEx");
                Transcriptionist[] transcriptionists = mywebref.EndgetManagedTranscriptionistsEx(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Transcriptionist[] GetManagedTranscriptionistsPayRates()
        {
            try
            {
                validateNode();
                // Returns transcriptionists with pay rates from
                // getManagedTranscriptionistsPayRate.
                IAsyncResult result = mywebref.BegingetManagedTranscriptionistsPayRate(null, null);
                waitUntilRequestCompletes(result, "getManagedTranscriptionistsPayRate");
                Transcriptionist[] transcriptionists = mywebref.EndgetManagedTranscriptionistsPayRate(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Transcriptionist[] GetManagedTranscriptionistsPayRatesEx(string transcriptionistId, string transAccount, string from, string to)
        {
            try
            {
                validateNode();
                // The id, account and from/to strings are forwarded unparsed. The log label is the
                // same as the non-Ex call.
                IAsyncResult result = mywebref.BegingetManagedTranscriptionistsPayRateEx(transcriptionistId, transAccount, from, to, null, null);
                waitUntilRequestCompletes(result, "getManagedTranscriptionistsPayRate");
                Transcriptionist[] transcriptionists = mywebref.EndgetManagedTranscriptionistsPayRateEx(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public QAReviewer[] GetManagedQAReviewersPayRates()
        {
            try
            {
                validateNode();
                // Returns QA reviewers with pay rates as the server sends them.
                IAsyncResult result = mywebref.BegingetManagedQAReviewersPayRate(null, null);
                waitUntilRequestCompletes(result, "getManagedQAReviewersPayRate");
                QAReviewer[] qaReviewers = mywebref.EndgetManagedQAReviewersPayRate(result);
                return qaReviewers;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Transcriptionist UpdateManagedTranscriptionistsPayRates(Transcriptionist transcriptionist)
        {
            try
            {
                validateNode();
                // Returns the transcriptionist the server sends back after the update, not the
                // argument.
                IAsyncResult result = mywebref.BeginUpdateManagedTranscriptionistsPayRate(transcriptionist, null, null);
                waitUntilRequestCompletes(result, "UpdateManagedTranscriptionistsPayRate");
                Transcriptionist transcriptionist1 = mywebref.EndUpdateManagedTranscriptionistsPayRate(result);
                return transcriptionist1;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public QAReviewer UpdateManagedQAReviewerPayRates(QAReviewer qaReviewer)
        {
            try
            {
                validateNode();
                // Returns the QA reviewer the server sends back after the update.
                IAsyncResult result = mywebref.BeginUpdateManagedQAReviewersPayRate(qaReviewer, null, null);
                waitUntilRequestCompletes(result, "UpdateManagedQAReviewersPayRate");
                QAReviewer qaReviewer1 = mywebref.EndUpdateManagedQAReviewersPayRate(result);
                return qaReviewer1;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Intercept[] GetInterceptThresholds()
        {
            try
            {
                validateNode();
                // Returns the Intercept[] from getInterceptThreshold as is.
                IAsyncResult result = mywebref.BegingetInterceptThreshold(null, null);
                waitUntilRequestCompletes(result, "getInterceptThreshold");
                Intercept[] transcriptionists = mywebref.EndgetInterceptThreshold(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Intercept[] GetInterceptThresholdsEx(string transcptionist, string transAccount)
        {
            try
            {
                validateNode();
                // Both filter strings are forwarded unchanged to getInterceptThresholdEx.
                IAsyncResult result = mywebref.BegingetInterceptThresholdEx(transcptionist, transAccount, null, null);
                waitUntilRequestCompletes(result, "getInterceptThresholdEx");
                Intercept[] transcriptionists = mywebref.EndgetInterceptThresholdEx(result);
                return transcriptionists;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Intercept SetInterceptThresholds(Intercept intercept)
        {
            try
            {
                validateNode();
                // Sends the update and returns the Intercept the server answers with.
                IAsyncResult result = mywebref.BeginUpdateInterceptThreshold(intercept, null, null);
                waitUntilRequestCompletes(result, "UpdateInterceptThreshold");
                Intercept intercept1 = mywebref.EndUpdateInterceptThreshold(result);
                return intercept1;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList getTransAccountSettings(string transAccount)
        {
            try
            {
                validateNode();
                // Wraps the TransAccountSetting[] for the given account in an ArrayList.
                IAsyncResult result = mywebref.BegingetTransAccountSettings(transAccount, null, null);
                waitUntilRequestCompletes(result, "getTransAccountSettings");
                TransAccountSetting[] val = mywebref.EndgetTransAccountSettings(result);
                ArrayList a = new ArrayList();

                a.AddRange(val);

                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList searchOrders(OrderSearchCriteria orderSearchCriteria)
        {
            try
            {
                validateNode();
                // Wraps the returned Order[] in an ArrayList; a null array would make AddRange
                // throw.
                IAsyncResult result = mywebref.BeginsearchOrder(orderSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "searchOrders");
                Order[] orders = mywebref.EndsearchOrder(result);
                ArrayList a = new ArrayList();
                a.AddRange(orders);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Order createOrder(Order order)
        {
            try
            {
                validateNode();
                // Returns the order as created by the server, not the argument.
                IAsyncResult result = mywebref.BegincreateOrder(order, null, null);
                waitUntilRequestCompletes(result, "createOrder");
                return mywebref.EndcreateOrder(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Order updateOrder(Order order)
        {
            try
            {
                validateNode();
                // Returns the order the server sends back after the update.
                IAsyncResult result = mywebref.BeginupdateOrder(order, null, null);
                waitUntilRequestCompletes(result, "updateOrder");
                return mywebref.EndupdateOrder(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Order getOrder(Order order)
        {
            try
            {
                validateNode();
                // Fetches the order matching the given one; null after a translated fault.
                IAsyncResult result = mywebref.BegingetOrder(order, null, null);
                waitUntilRequestCompletes(result, "getOrder");
                return mywebref.EndgetOrder(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList getOrderRoutingSlips(Order order)
        {
            try
            {
                validateNode();
                // Wraps the RoutingSlip[] returned for the order in an ArrayList.
                IAsyncResult result = mywebref.BegingetOrderRoutingSlip(order, null, null);
                waitUntilRequestCompletes(result, "getOrderRoutingSlips");
                RoutingSlip[] routingSlips = mywebref.EndgetOrderRoutingSlip(result);
                ArrayList a = new ArrayList();
                a.AddRange(routingSlips);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public void createOrderRoutingSlips(RoutingSlip[] routingSlips, Order order)
        {
            try
            {
                validateNode();
                // Sends the slips and their order in one request; void, so failure shows only as
                // an exception.
                IAsyncResult result = mywebref.BegincreateOrderRoutingSlips(routingSlips, order, null, null);
                waitUntilRequestCompletes(result, "createOrderRoutingSlips");
                mywebref.EndcreateOrderRoutingSlips(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }

        /// <summary>
        /// Search for patients.
        /// </summary>
        /// <param name="patientSearchCriteria"></param>
        public ArrayList SearchPatients(PatientSearchCriteria patientSearchCriteria)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BeginsearchPatients(patientSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "lookupPatient");
                // Wraps the Patient[] in an ArrayList; the log label is lookupPatient.
                Patient[] obj = mywebref.EndsearchPatients(result);
                ArrayList a = new ArrayList();
                a.AddRange(obj);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null; //to avoid build error
            }
        }

        public ArrayList SearchPatientsWithReports(PatientSearchCriteria patientSearchCriteria)
        {
            try
            {
                validateNode();
                // Like SearchPatients, but calls searchPatientsWithReports.
                IAsyncResult result = mywebref.BeginsearchPatientsWithReports(patientSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "searchPatientsWithReports");
                Patient[] val = mywebref.EndsearchPatientsWithReports(result);
                ArrayList a = new ArrayList();
                a.AddRange(val);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null; //to avoid build error
            }
        }

        public Patient createPatient(Patient patient, bool autoGenerateMRN)
        {
            try
            {
                validateNode();
                // autoGenerateMRN is forwarded to the server; the returned Patient is the server's
                // copy.
                IAsyncResult result = mywebref.BegincreatePatient(patient, autoGenerateMRN, null, null);
                waitUntilRequestCompletes(result, "createPatient");
                return mywebref.EndcreatePatient(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null; //to avoid build error
            }
        }

        public Patient updatePatient(Patient patient)
        {
            try
            {
                validateNode();
                // Returns the patient the server sends back after the update.
                IAsyncResult result = mywebref.BeginupdatePatient(patient, null, null);
                waitUntilRequestCompletes(result, "updatePatient");
                return mywebref.EndupdatePatient(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null; //to avoid build error
            }
        }

        public void mergePatientMrn(string patientMrnOriginal, string patientMrnNew, string transAccount)
        {
            try
            {
                validateNode();
                // Forwards the original MRN, the new MRN and the account in that order to
                // mergeMrn.
                IAsyncResult result = mywebref.BeginmergeMrn(patientMrnOriginal, patientMrnNew, transAccount, null, null);
                waitUntilRequestCompletes(result, "mergePatientMrn");
                mywebref.EndmergeMrn(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }

        public Patient getPatient(Patient patient)
        {
            try
            {
                validateNode();
                // Fetches the patient matching the given one; null after a translated fault.
                IAsyncResult result = mywebref.BegingetPatient(patient, null, null);
                waitUntilRequestCompletes(result, "getPatient");
                return mywebref.EndgetPatient(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public byte[] getReportBatch(Report[] reports)
        {
            try
            {
                validateNode();
                // Sends all reports at once and returns one byte array for the whole batch.
                IAsyncResult result = mywebref.BegingetReportBatch(reports, null, null);
                waitUntilRequestCompletes(result, "getReportBatch");
                return mywebref.EndgetReportBatch(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public void SubmitADT(int interfaceID, byte[] bytes)
        {
            try
            {
                validateNode();
                // Sends the interface id with the raw bytes; void, so failure shows only as an
                // exception.
                IAsyncResult result = mywebref.BeginsubmitADT(interfaceID, bytes, null, null);
                waitUntilRequestCompletes(result, "submitADT");
                mywebref.EndsubmitADT(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }
        public Template getTemplate(string account, string filename, bool includeFileContents)
        {
            try
            {
                validateNode();
                // includeFileContents is forwarded, so the file bytes in the returned Template
                // depend on it.
                IAsyncResult result = mywebref.BegingetTemplate(account, filename, includeFileContents, null, null);
                waitUntilRequestCompletes(result, "getTemplate");
                return mywebref.EndgetTemplate(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public Template[] getTemplates(string account, bool includeFileContents)
        {
            try
            {
                validateNode();
                // Returns every template for the account, with contents controlled by
                // includeFileContents.
                IAsyncResult result = mywebref.BegingetTemplates(account, includeFileContents, null, null);
                waitUntilRequestCompletes(result, "getTemplates");
                return mywebref.EndgetTemplates(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ArrayList getAnnouncements()
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetAnnouncements(null, null);
                waitUntilRequestCompletes(result, "getAnnouncements");
                // Wraps the Announcement[] in an ArrayList; a null array would make AddRange
                // throw.
                Announcement[] announces = mywebref.EndgetAnnouncements(result);
                ArrayList a = new ArrayList();
                a.AddRange(announces);
                return a;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public string getMyProductivity(ProductivitySearchCriteria psc)
        {
            try
            {
                validateNode();
                IAsyncResult result = mywebref.BegingetMyProductivity(psc, null, null);
                // Returns the productivity result string as is, or null after a translated fault.
                waitUntilRequestCompletes(result, "getMyProductivity");
                string val = mywebref.EndgetMyProductivity(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ResultsetHolder lookupReports(ReportSearchCriteria reportSearchCriteria)
        {
            try
            {
                validateNode();
                // The proxy operation is searchReport2; the ResultsetHolder is returned without
                // conversion.
                IAsyncResult result = mywebref.BeginsearchReport2(reportSearchCriteria, null, null);
                waitUntilRequestCompletes(result, "lookupReports2");
                ResultsetHolder val = mywebref.EndsearchReport2(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public Voice submitVoice2(byte[] bytes, string extSys, VoiceWorktype worktype, Physician dictatingPhys, string priority, string mrn, string extVoiceId, string extCreationDate)
        {
            try
            {
                validateNode();
                // All arguments are forwarded in order, except a fixed "3" inserted after mrn that
                // callers cannot change.
                IAsyncResult result = mywebref.BeginsubmitVoice2(bytes, extSys, worktype, dictatingPhys, priority, mrn, "3", extVoiceId, extCreationDate, null, null);
                waitUntilRequestCompletes(result, "submitVoice2");
                Voice val = mywebref.EndsubmitVoice2(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }

        }

        public ScoreCard getReportCurrentScorecard(int transId)
        {
            try
            {
                validateNode();
                // Returns the current scorecard for transId, or null after a translated fault.
                IAsyncResult result = mywebref.BegingetCurrentReportScorecard(transId, null, null);
                waitUntilRequestCompletes(result, "getCurrentReportScorecard");
                ScoreCard val = mywebref.EndgetCurrentReportScorecard(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public ScoreCard getReportInterceptScorecard(int transId)
        {
            try
            {
                validateNode();
                // Returns the intercept scorecard for transId.
                IAsyncResult result = mywebref.BegingetReportInterceptScorecard(transId, null, null);
                waitUntilRequestCompletes(result, "getReportInterceptScorecard");
                ScoreCard val = mywebref.EndgetReportInterceptScorecard(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }

        public string getQAReason(int qaTypeIndicator, int transId)
        {
            try
            {
                validateNode();
                // The wrapper takes qaTypeIndicator first, but the proxy call receives transId
                // first.
                IAsyncResult result = mywebref.BegingetQAReason(transId, qaTypeIndicator, null, null);
                waitUntilRequestCompletes(result, "getQAReason");
                string val = mywebref.EndgetQAReason(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }

        }

        public ScoreCard getReportRequestScorecard(int transId)
        {
            try
            {
                validateNode();
                // Returns the request scorecard for transId.
                IAsyncResult result = mywebref.BegingetReportRequestScorecard(transId, null, null);
                waitUntilRequestCompletes(result, "getReportRequestScorecard");
                ScoreCard val = mywebref.EndgetReportRequestScorecard(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }
        public ScoreCard getReportRejectScorecard(int transId)
        {
            try
            {
                validateNode();
                // Returns the reject scorecard for transId.
                IAsyncResult result = mywebref.BegingetReportRejectScorecard(transId, null, null);
                waitUntilRequestCompletes(result, "getReportRejectScorecard");
                ScoreCard val = mywebref.EndgetReportRejectScorecard(result);
                return val;
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
                return null;
            }
        }


        public string getClusterMessage()
        {
            // Returns null without contacting any server.
            return null;
        }

        public void raiseException(int i)
        {
            try
            {
                validateNode();

                // Sends i to the remote raiseException operation. A resulting SOAP fault goes
                // through translateSoapException, so the caller receives whatever library
                // exception it maps to.
                IAsyncResult result = mywebref.BeginraiseException(i, null, null);
                waitUntilRequestCompletes(result, "raiseException");

                mywebref.EndraiseException(result);
            }
            catch (SoapException e)
            {
                global::IxneLia.SharedCodeCS.Util.ExceptionUtil.translateSoapException(e);
            }
        }
    }
}
