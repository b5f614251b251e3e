/*
 * Calls a SOAP RPC service through SoapHttpClientProtocol. Each operation comes as three methods:
 * a blocking method built on Invoke, and a Begin/End pair built on BeginInvoke and EndInvoke.
 * Every call packs its arguments into an object array in parameter order. The base class
 * serializes them under the shared request namespace, posts them to Url and parses the reply, and
 * the proxy casts the reply's first slot to the declared return type. The string passed to Invoke
 * or BeginInvoke must name a method of this class, because the base class reads that method's
 * attributes and parameter names to shape the message.
 */
namespace MDT2TestAutomation.SoapReferences.TranscriptionEndpoint {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// The debugger steps over these proxy bodies instead of into them, and the designer category
    /// makes the class open as code rather than as a design surface.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="TranscriptionWebServiceBinding", Namespace="http://com.test/wsdl/TranscriptionEndpoint")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(list))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(ChainedException))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(ServiceStateException))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(CodedException))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(PreferredRule))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(ReportFeedback))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(TransAccountSetting))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(ScoreCardDetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(Announcement))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(AccountRouting))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(RoutingSlip))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(FaxEntry))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(AuditEntry))]
    public class TranscriptionEndpoint : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// A new proxy points at a fixed default endpoint. Tests that target another host must
        /// assign Url after construction and before the first call, because each call reads Url
        /// when it is made.
        /// </summary>
        public TranscriptionEndpoint() {
            this.Url = "http://localhost:80/transcription-1.3/hello";
        }
        
        /// <summary>
        /// Sends one ReportEx as the only RPC part and reads an int from the accessor named result.
        /// The cast unboxes, so a null result slot would throw a NullReferenceException instead of
        /// yielding zero.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int IncompleteReportEx(ReportEx ReportEx_1) {
            // Wraps ReportEx_1 in a one-element array. The base class matches array slots to the
            // sync method's parameters by position.
            object[] results = this.Invoke("IncompleteReportEx", new object[] {
                        ReportEx_1});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Starts the same operation without blocking. The request shape comes from the attributes
        /// on IncompleteReportEx, not from this method, so both must pass the same operation name
        /// string.
        /// </summary>
        public System.IAsyncResult BeginIncompleteReportEx(ReportEx ReportEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("IncompleteReportEx", new object[] {
                        ReportEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the call begun by BeginIncompleteReportEx finishes, rethrows any fault
        /// raised during it, then unboxes the first result slot as the int the service returned.
        /// </summary>
        public int EndIncompleteReportEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Has no return attribute and no cast, so the reply body is discarded and success means
        /// only that Invoke did not throw. Report_1 fills slot 0 and String_2 fills slot 1,
        /// matching the declared parameter order.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void RejectReportEx(Report Report_1, string String_2) {
            this.Invoke("RejectReportEx", new object[] {
                        Report_1,
                        String_2});
        }
        
        /// <summary>
        /// Queues the reject call on the base class's asynchronous path. The string and the Report
        /// go into the argument array in the same order as in the blocking form.
        /// </summary>
        public System.IAsyncResult BeginRejectReportEx(Report Report_1, string String_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RejectReportEx", new object[] {
                        Report_1,
                        String_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns nothing, but calling it is still the only way to learn whether the asynchronous
        /// reject faulted, because EndInvoke rethrows the error here.
        /// </summary>
        public void EndRejectReportEx(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// The two arguments travel as separate RPC parts named after the parameters, ReportEx_1
        /// then int_2. Renaming either parameter of this method renames its element on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int ReserveForQAUser(ReportEx ReportEx_1, int int_2) {
            object[] results = this.Invoke("ReserveForQAUser", new object[] {
                        ReportEx_1,
                        int_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Boxes int_2 into slot 1 next to the ReportEx. The callback, if not null, runs once the
        /// reply or an error has arrived.
        /// </summary>
        public System.IAsyncResult BeginReserveForQAUser(ReportEx ReportEx_1, int int_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ReserveForQAUser", new object[] {
                        ReportEx_1,
                        int_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the int from results[0] of the finished call. Pass exactly the IAsyncResult from
        /// BeginReserveForQAUser, because a handle from another operation could make this unboxing
        /// cast fail.
        /// </summary>
        public int EndReserveForQAUser(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Same shape as IncompleteReportEx under a distinct operation name. The literal passed to
        /// Invoke must stay identical to this method's name, or the base class cannot find its
        /// metadata.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int ReturnToQAPool(ReportEx ReportEx_1) {
            object[] results = this.Invoke("ReturnToQAPool", new object[] {
                        ReportEx_1});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// The callback runs once the reply or an error arrives, and asyncState comes back
        /// unchanged through the AsyncState of the returned IAsyncResult.
        /// </summary>
        public System.IAsyncResult BeginReturnToQAPool(ReportEx ReportEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ReturnToQAPool", new object[] {
                        ReportEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int for the ReturnToQAPool call. A fault from the service surfaces here, not
        /// in the Begin method.
        /// </summary>
        public int EndReturnToQAPool(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Takes a ReportEx and an int and returns the int the service writes into its result
        /// element. Nothing here checks or defaults either argument before sending.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int SendReportForReview(ReportEx ReportEx_1, int int_2) {
            object[] results = this.Invoke("SendReportForReview", new object[] {
                        ReportEx_1,
                        int_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins SendReportForReview with ReportEx_1 in slot 0 and int_2 in slot 1, the same
        /// layout as the blocking form.
        /// </summary>
        public System.IAsyncResult BeginSendReportForReview(ReportEx ReportEx_1, int int_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SendReportForReview", new object[] {
                        ReportEx_1,
                        int_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes BeginSendReportForReview. The unboxing cast expects a boxed int in slot 0 and
        /// throws InvalidCastException if the deserialized value has any other type.
        /// </summary>
        public int EndSendReportForReview(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Round-trips an Intercept. The argument is serialized, and the object returned is a new
        /// instance deserialized from the reply, so callers read updated values from the return
        /// value rather than from Intercept_1.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Intercept UpdateInterceptThreshold(Intercept Intercept_1) {
            object[] results = this.Invoke("UpdateInterceptThreshold", new object[] {
                        Intercept_1});
            return ((Intercept)(results[0]));
        }
        
        /// <summary>
        /// Begins the Intercept update. The object is referenced from the argument array until the
        /// base class writes the request.
        /// </summary>
        public System.IAsyncResult BeginUpdateInterceptThreshold(Intercept Intercept_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateInterceptThreshold", new object[] {
                        Intercept_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to Intercept. Unlike the int-returning End methods, a null slot passes
        /// through this reference cast as null instead of throwing.
        /// </summary>
        public Intercept EndUpdateInterceptThreshold(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Intercept)(results[0]));
        }
        
        /// <summary>
        /// Sends one QAReviewer and returns the QAReviewer read from the reply. Only serializable
        /// public members of the object reach the message.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public QAReviewer UpdateManagedQAReviewersPayRate(QAReviewer QAReviewer_1) {
            object[] results = this.Invoke("UpdateManagedQAReviewersPayRate", new object[] {
                        QAReviewer_1});
            return ((QAReviewer)(results[0]));
        }
        
        /// <summary>
        /// Begins the reviewer update without waiting. Pass the returned handle to
        /// EndUpdateManagedQAReviewersPayRate to get the reviewer object from the reply.
        /// </summary>
        public System.IAsyncResult BeginUpdateManagedQAReviewersPayRate(QAReviewer QAReviewer_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateManagedQAReviewersPayRate", new object[] {
                        QAReviewer_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the reviewer update, rethrows any fault, and returns slot 0 as a QAReviewer,
        /// or null if the slot was empty.
        /// </summary>
        public QAReviewer EndUpdateManagedQAReviewersPayRate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((QAReviewer)(results[0]));
        }
        
        /// <summary>
        /// Same shape as the reviewer update, for Transcriptionist: one object goes out and a
        /// separately deserialized object comes back in slot 0 of the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Transcriptionist UpdateManagedTranscriptionistsPayRate(Transcriptionist Transcriptionist_1) {
            object[] results = this.Invoke("UpdateManagedTranscriptionistsPayRate", new object[] {
                        Transcriptionist_1});
            return ((Transcriptionist)(results[0]));
        }
        
        /// <summary>
        /// Begins the Transcriptionist update. The callback may run on a thread other than the
        /// caller's, so code inside it must not assume the caller's context.
        /// </summary>
        public System.IAsyncResult BeginUpdateManagedTranscriptionistsPayRate(Transcriptionist Transcriptionist_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateManagedTranscriptionistsPayRate", new object[] {
                        Transcriptionist_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends the call started by BeginUpdateManagedTranscriptionistsPayRate and returns slot 0
        /// as a Transcriptionist, or null if the reply carried none.
        /// </summary>
        public Transcriptionist EndUpdateManagedTranscriptionistsPayRate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Transcriptionist)(results[0]));
        }
        
        /// <summary>
        /// Passes three strings by position, String_1 through String_3, and returns the service's
        /// bool. Nothing on this side checks the strings for null or empty values before sending.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public bool authenticate(string String_1, string String_2, string String_3) {
            // Swapping two of these strings would still compile and send, because the base class
            // fills parameters by slot index, not by value type.
            object[] results = this.Invoke("authenticate", new object[] {
                        String_1,
                        String_2,
                        String_3});
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Begin form of authenticate. The lower-case operation name is passed exactly as written,
        /// because the base class matches it against the blocking method's name.
        /// </summary>
        public System.IAsyncResult Beginauthenticate(string String_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("authenticate", new object[] {
                        String_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the bool from slot 0. A fault during the call surfaces here rather than in
        /// Beginauthenticate.
        /// </summary>
        public bool Endauthenticate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Same three-string argument list as authenticate, but a separate operation whose result
        /// element is decoded as int instead of bool.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int authenticateEx(string String_1, string String_2, string String_3) {
            object[] results = this.Invoke("authenticateEx", new object[] {
                        String_1,
                        String_2,
                        String_3});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins authenticateEx. The three strings are captured into a new argument array at this
        /// moment.
        /// </summary>
        public System.IAsyncResult BeginauthenticateEx(string String_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("authenticateEx", new object[] {
                        String_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the int of the finished authenticateEx call. Unboxing throws if the deserializer
        /// put a value of another type, or null, into that slot.
        /// </summary>
        public int EndauthenticateEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Takes no arguments. An empty object array, not null, is passed so the base class finds
        /// zero values for zero parameters, and the bool reply is unboxed from slot 0.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public bool canWeTalk() {
            object[] results = this.Invoke("canWeTalk", new object[0]);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Parameterless Begin: only the callback and state are supplied, next to a fresh empty
        /// argument array.
        /// </summary>
        public System.IAsyncResult BegincanWeTalk(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("canWeTalk", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the bool from the finished canWeTalk call and rethrows any transport or SOAP
        /// error that occurred.
        /// </summary>
        public bool EndcanWeTalk(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Sends three strings in declared order and unboxes a bool. The values are placed as plain
        /// RPC parts in the message body.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public bool changePassword(string String_1, string String_2, string String_3) {
            object[] results = this.Invoke("changePassword", new object[] {
                        String_1,
                        String_2,
                        String_3});
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Begins changePassword. The three strings fill slots 0 to 2 in the same order as in the
        /// blocking method.
        /// </summary>
        public System.IAsyncResult BeginchangePassword(string String_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("changePassword", new object[] {
                        String_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Finishes changePassword. The bool comes from the reply accessor named result, as set by
        /// the return attribute on the blocking method.
        /// </summary>
        public bool EndchangePassword(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Pairs an Account object with one string. The Account is serialized under SOAP encoding
        /// rules, so only its serializable public members reach the service.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public bool changePasswordEx(Account Account_1, string String_2) {
            object[] results = this.Invoke("changePasswordEx", new object[] {
                        Account_1,
                        String_2});
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Begins changePasswordEx with Account_1 in slot 0 and String_2 in slot 1.
        /// </summary>
        public System.IAsyncResult BeginchangePasswordEx(Account Account_1, string String_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("changePasswordEx", new object[] {
                        Account_1,
                        String_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the bool for the call started with BeginchangePasswordEx. A null slot would make
        /// the unboxing cast throw.
        /// </summary>
        public bool EndchangePasswordEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Lower-case sibling of IncompleteReportEx: the same ReportEx argument and int result, but
        /// a different operation name on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int completeReportEx(ReportEx ReportEx_1) {
            object[] results = this.Invoke("completeReportEx", new object[] {
                        ReportEx_1});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Starts completeReportEx asynchronously. Wait on the returned handle's AsyncWaitHandle,
        /// or simply call EndcompleteReportEx, which blocks until the reply arrives.
        /// </summary>
        public System.IAsyncResult BegincompleteReportEx(ReportEx ReportEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("completeReportEx", new object[] {
                        ReportEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the int from the completed completeReportEx call after EndInvoke has rethrown
        /// any fault.
        /// </summary>
        public int EndcompleteReportEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a Voice array as one RPC part and receives a VoiceRequestStatus array. The two
        /// arrays are independent, and nothing here checks that their lengths match.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] completeVoice(Voice[] arrayOfVoice_1) {
            // The Voice array is wrapped as the single element of the argument array, so the whole
            // array becomes one part rather than one part per Voice.
            object[] results = this.Invoke("completeVoice", new object[] {
                        arrayOfVoice_1});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins completeVoice with the Voice array as the only argument slot.
        /// </summary>
        public System.IAsyncResult BegincompleteVoice(Voice[] arrayOfVoice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("completeVoice", new object[] {
                        arrayOfVoice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to VoiceRequestStatus[]. A null slot passes through the reference cast, so
        /// check before indexing.
        /// </summary>
        public VoiceRequestStatus[] EndcompleteVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Sends an Account and returns the Account the service sends back. Values filled in by the
        /// service are visible only on the returned object, not on Account_1.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Account createAccount(Account Account_1) {
            object[] results = this.Invoke("createAccount", new object[] {
                        Account_1});
            return ((Account)(results[0]));
        }
        
        /// <summary>
        /// Begins createAccount. The returned IAsyncResult is the only link to the reply, so keep
        /// it until EndcreateAccount is called.
        /// </summary>
        public System.IAsyncResult BegincreateAccount(Account Account_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("createAccount", new object[] {
                        Account_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes BegincreateAccount and returns the deserialized Account from slot 0.
        /// </summary>
        public Account EndcreateAccount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Account)(results[0]));
        }
        
        /// <summary>
        /// Same round-trip shape as createAccount, applied to Order. Order_1 is left untouched, and
        /// the reply's Order is a new object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Order createOrder(Order Order_1) {
            object[] results = this.Invoke("createOrder", new object[] {
                        Order_1});
            return ((Order)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking createOrder. Callback and asyncState may both be null, in which case the
        /// caller must keep the IAsyncResult and call EndcreateOrder itself.
        /// </summary>
        public System.IAsyncResult BegincreateOrder(Order Order_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("createOrder", new object[] {
                        Order_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Order from the finished call, or null if slot 0 held none.
        /// </summary>
        public Order EndcreateOrder(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Order)(results[0]));
        }
        
        /// <summary>
        /// Sends a RoutingSlip array followed by an Order and reads no result. The array comes
        /// first because wire order follows this signature.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void createOrderRoutingSlips(RoutingSlip[] arrayOfRoutingSlip_1, Order Order_2) {
            this.Invoke("createOrderRoutingSlips", new object[] {
                        arrayOfRoutingSlip_1,
                        Order_2});
        }
        
        /// <summary>
        /// Begins createOrderRoutingSlips. The array and the Order keep the same slot order as the
        /// blocking form, so they map to the same parts.
        /// </summary>
        public System.IAsyncResult BegincreateOrderRoutingSlips(RoutingSlip[] arrayOfRoutingSlip_1, Order Order_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("createOrderRoutingSlips", new object[] {
                        arrayOfRoutingSlip_1,
                        Order_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Call this even though nothing is returned; otherwise a fault from the asynchronous send
        /// goes unobserved.
        /// </summary>
        public void EndcreateOrderRoutingSlips(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Combines a Patient with a bool flag in slots 0 and 1 and returns the Patient from the
        /// reply as a separate object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Patient createPatient(Patient Patient_1, bool boolean_2) {
            object[] results = this.Invoke("createPatient", new object[] {
                        Patient_1,
                        boolean_2});
            return ((Patient)(results[0]));
        }
        
        /// <summary>
        /// Begins createPatient. The bool is boxed into slot 1 of the argument array.
        /// </summary>
        public System.IAsyncResult BegincreatePatient(Patient Patient_1, bool boolean_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("createPatient", new object[] {
                        Patient_1,
                        boolean_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns slot 0 of the completed BegincreatePatient call cast to Patient.
        /// </summary>
        public Patient EndcreatePatient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Patient)(results[0]));
        }
        
        /// <summary>
        /// Sends an Account first and an AccountRouting array second, with no return value.
        /// AccountRouting also appears in the class-level SoapInclude list.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void createReferringAccountAssociation(Account Account_1, AccountRouting[] arrayOfAccountRouting_2) {
            this.Invoke("createReferringAccountAssociation", new object[] {
                        Account_1,
                        arrayOfAccountRouting_2});
        }
        
        /// <summary>
        /// Begins the association call with the Account in slot 0 and the routing array as one part
        /// in slot 1.
        /// </summary>
        public System.IAsyncResult BegincreateReferringAccountAssociation(Account Account_1, AccountRouting[] arrayOfAccountRouting_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("createReferringAccountAssociation", new object[] {
                        Account_1,
                        arrayOfAccountRouting_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends BegincreateReferringAccountAssociation. It returns nothing; it waits for completion
        /// and surfaces errors.
        /// </summary>
        public void EndcreateReferringAccountAssociation(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Parameterless fetch of an Announcement array. Announcement is one of the SoapInclude
        /// types on the class.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Announcement[] getAnnouncements() {
            object[] results = this.Invoke("getAnnouncements", new object[0]);
            return ((Announcement[])(results[0]));
        }
        
        /// <summary>
        /// Begins getAnnouncements with an empty argument array; the results come back through
        /// EndgetAnnouncements.
        /// </summary>
        public System.IAsyncResult BegingetAnnouncements(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getAnnouncements", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Announcement array from the finished call. The reference cast passes null
        /// through, so check for null before iterating.
        /// </summary>
        public Announcement[] EndgetAnnouncements(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Announcement[])(results[0]));
        }
        
        /// <summary>
        /// Returns a plain string array read from the result accessor. No request arguments are
        /// sent.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public string[] getAutomateTransAccounts() {
            object[] results = this.Invoke("getAutomateTransAccounts", new object[0]);
            return ((string[])(results[0]));
        }
        
        public System.IAsyncResult BegingetAutomateTransAccounts(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getAutomateTransAccounts", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Casts the deserialized result to string[] for the call begun by
        /// BegingetAutomateTransAccounts.
        /// </summary>
        public string[] EndgetAutomateTransAccounts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }
        
        /// <summary>
        /// Sends one int and receives a byte array marked base64Binary. The payload travels as
        /// base64 text in the result element and is decoded back to raw bytes before this cast.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result", DataType="base64Binary")]
        public byte[] getBytes(int int_1) {
            object[] results = this.Invoke("getBytes", new object[] {
                        int_1});
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// The Begin form has no DataType attribute of its own, yet the response still decodes as
        /// base64, because the base class takes the message shape from getBytes.
        /// </summary>
        public System.IAsyncResult BegingetBytes(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getBytes", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the decoded bytes of the finished call. The array belongs to the caller once
        /// returned.
        /// </summary>
        public byte[] EndgetBytes(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// Passes one int and returns the ScoreCard deserialized from the reply's result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ScoreCard getCurrentReportScorecard(int int_1) {
            object[] results = this.Invoke("getCurrentReportScorecard", new object[] {
                        int_1});
            return ((ScoreCard)(results[0]));
        }
        
        /// <summary>
        /// Begins getCurrentReportScorecard with int_1 boxed into a one-element argument array.
        /// </summary>
        public System.IAsyncResult BegingetCurrentReportScorecard(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getCurrentReportScorecard", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Finishes the scorecard request. The cast yields null rather than throwing if no
        /// ScoreCard was returned.
        /// </summary>
        public ScoreCard EndgetCurrentReportScorecard(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ScoreCard)(results[0]));
        }
        
        /// <summary>
        /// Fetches an Intercept array without arguments. UpdateInterceptThreshold in this class
        /// sends a single Intercept, not an array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Intercept[] getInterceptThreshold() {
            object[] results = this.Invoke("getInterceptThreshold", new object[0]);
            return ((Intercept[])(results[0]));
        }
        
        /// <summary>
        /// Begins getInterceptThreshold; only callback and state accompany the empty argument
        /// array.
        /// </summary>
        public System.IAsyncResult BegingetInterceptThreshold(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getInterceptThreshold", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Intercept[] from slot 0 of the finished call.
        /// </summary>
        public Intercept[] EndgetInterceptThreshold(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Intercept[])(results[0]));
        }
        
        /// <summary>
        /// Variant of getInterceptThreshold that sends two strings, String_1 then String_2, and
        /// receives the same Intercept array type.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Intercept[] getInterceptThresholdEx(string String_1, string String_2) {
            object[] results = this.Invoke("getInterceptThresholdEx", new object[] {
                        String_1,
                        String_2});
            return ((Intercept[])(results[0]));
        }
        
        /// <summary>
        /// Begins getInterceptThresholdEx. The two strings are captured into the argument array by
        /// this call.
        /// </summary>
        public System.IAsyncResult BegingetInterceptThresholdEx(string String_1, string String_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getInterceptThresholdEx", new object[] {
                        String_1,
                        String_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Intercept array of the two-string call once EndInvoke has completed.
        /// </summary>
        public Intercept[] EndgetInterceptThresholdEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Intercept[])(results[0]));
        }
        
        /// <summary>
        /// Parameterless call returning QAReviewer[]. No filter is sent in the request, so any
        /// selection happens on the service side.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public QAReviewer[] getManagedQAReviewers() {
            object[] results = this.Invoke("getManagedQAReviewers", new object[0]);
            return ((QAReviewer[])(results[0]));
        }
        
        /// <summary>
        /// Begins the reviewer list fetch with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetManagedQAReviewers(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedQAReviewers", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the reviewer array produced by the asynchronous getManagedQAReviewers call.
        /// </summary>
        public QAReviewer[] EndgetManagedQAReviewers(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((QAReviewer[])(results[0]));
        }
        
        /// <summary>
        /// Same signature as getManagedQAReviewers but a separate operation name, so the two can
        /// return different contents while sharing the QAReviewer[] type.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public QAReviewer[] getManagedQAReviewersPayRate() {
            object[] results = this.Invoke("getManagedQAReviewersPayRate", new object[0]);
            return ((QAReviewer[])(results[0]));
        }
        
        /// <summary>
        /// Starts getManagedQAReviewersPayRate with an empty argument array; the results arrive
        /// through EndgetManagedQAReviewersPayRate.
        /// </summary>
        public System.IAsyncResult BegingetManagedQAReviewersPayRate(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedQAReviewersPayRate", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Pass only the handle from BegingetManagedQAReviewersPayRate. EndgetManagedQAReviewers
        /// returns the same type, so a mixed-up handle would cast cleanly and return the other
        /// operation's data.
        /// </summary>
        public QAReviewer[] EndgetManagedQAReviewersPayRate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((QAReviewer[])(results[0]));
        }
        
        /// <summary>
        /// Returns Transcriptionist[] with no request parameters. Each element is a newly
        /// deserialized object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Transcriptionist[] getManagedTranscriptionists() {
            object[] results = this.Invoke("getManagedTranscriptionists", new object[0]);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Begins getManagedTranscriptionists; nothing but the callback and state is supplied.
        /// </summary>
        public System.IAsyncResult BegingetManagedTranscriptionists(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedTranscriptionists", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to Transcriptionist[] once the getManagedTranscriptionists call completes.
        /// </summary>
        public Transcriptionist[] EndgetManagedTranscriptionists(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Variant with the same empty argument list and Transcriptionist[] result; only the
        /// operation name on the wire differs from getManagedTranscriptionists.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Transcriptionist[] getManagedTranscriptionistsEx() {
            object[] results = this.Invoke("getManagedTranscriptionistsEx", new object[0]);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Begins getManagedTranscriptionistsEx with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetManagedTranscriptionistsEx(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedTranscriptionistsEx", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Transcriptionist array of the finished getManagedTranscriptionistsEx call.
        /// </summary>
        public Transcriptionist[] EndgetManagedTranscriptionistsEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// A third parameterless operation returning Transcriptionist[], distinguished from its
        /// siblings only by the operation name string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Transcriptionist[] getManagedTranscriptionistsPayRate() {
            object[] results = this.Invoke("getManagedTranscriptionistsPayRate", new object[0]);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Begins getManagedTranscriptionistsPayRate without arguments.
        /// </summary>
        public System.IAsyncResult BegingetManagedTranscriptionistsPayRate(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedTranscriptionistsPayRate", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Pass only the handle from BegingetManagedTranscriptionistsPayRate. The sibling End
        /// methods return the same array type, so a mixed-up handle would cast cleanly and return
        /// another operation's data.
        /// </summary>
        public Transcriptionist[] EndgetManagedTranscriptionistsPayRate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Four strings are sent by position as String_1 through String_4. The result has the same
        /// Transcriptionist[] type as the parameterless variant.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Transcriptionist[] getManagedTranscriptionistsPayRateEx(string String_1, string String_2, string String_3, string String_4) {
            object[] results = this.Invoke("getManagedTranscriptionistsPayRateEx", new object[] {
                        String_1,
                        String_2,
                        String_3,
                        String_4});
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Begins the four-string call. The strings fill slots 0 to 3 exactly as in the blocking
        /// method.
        /// </summary>
        public System.IAsyncResult BegingetManagedTranscriptionistsPayRateEx(string String_1, string String_2, string String_3, string String_4, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedTranscriptionistsPayRateEx", new object[] {
                        String_1,
                        String_2,
                        String_3,
                        String_4}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes the four-string request and returns its Transcriptionist array.
        /// </summary>
        public Transcriptionist[] EndgetManagedTranscriptionistsPayRateEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Takes nothing and returns a VoiceWorktype array read from the result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceWorktype[] getManagedVoiceWorktypesDelayedStats() {
            object[] results = this.Invoke("getManagedVoiceWorktypesDelayedStats", new object[0]);
            return ((VoiceWorktype[])(results[0]));
        }
        
        /// <summary>
        /// Begins getManagedVoiceWorktypesDelayedStats with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetManagedVoiceWorktypesDelayedStats(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getManagedVoiceWorktypesDelayedStats", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceWorktype[] of the finished call, or null if slot 0 was null.
        /// </summary>
        public VoiceWorktype[] EndgetManagedVoiceWorktypesDelayedStats(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceWorktype[])(results[0]));
        }
        
        /// <summary>
        /// Sends a ProductivitySearchCriteria object and gets back a single string rather than a
        /// typed object. Any structure inside that string is left for the caller to parse.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public string getMyProductivity(ProductivitySearchCriteria ProductivitySearchCriteria_1) {
            object[] results = this.Invoke("getMyProductivity", new object[] {
                        ProductivitySearchCriteria_1});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Begins getMyProductivity with the criteria object in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetMyProductivity(ProductivitySearchCriteria ProductivitySearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getMyProductivity", new object[] {
                        ProductivitySearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to string; a null passes through unchanged.
        /// </summary>
        public string EndgetMyProductivity(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends an Order and returns an Order. The returned Order is a separate deserialized
        /// object; Order_1 is not updated in place.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Order getOrder(Order Order_1) {
            object[] results = this.Invoke("getOrder", new object[] {
                        Order_1});
            return ((Order)(results[0]));
        }
        
        /// <summary>
        /// Begins getOrder. The Order passed in is placed into the argument array by reference.
        /// </summary>
        public System.IAsyncResult BegingetOrder(Order Order_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOrder", new object[] {
                        Order_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Order from the completed getOrder call.
        /// </summary>
        public Order EndgetOrder(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Order)(results[0]));
        }
        
        /// <summary>
        /// Sends one Order and reads a RoutingSlip array. RoutingSlip is one of the SoapInclude
        /// types on the class.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RoutingSlip[] getOrderRoutingSlip(Order Order_1) {
            object[] results = this.Invoke("getOrderRoutingSlip", new object[] {
                        Order_1});
            return ((RoutingSlip[])(results[0]));
        }
        
        /// <summary>
        /// Begins getOrderRoutingSlip with Order_1 as the only part.
        /// </summary>
        public System.IAsyncResult BegingetOrderRoutingSlip(Order Order_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOrderRoutingSlip", new object[] {
                        Order_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the routing slips from the finished call as RoutingSlip[].
        /// </summary>
        public RoutingSlip[] EndgetOrderRoutingSlip(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RoutingSlip[])(results[0]));
        }
        
        /// <summary>
        /// Patient in, Patient out, with the result taken from the accessor named result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Patient getPatient(Patient Patient_1) {
            object[] results = this.Invoke("getPatient", new object[] {
                        Patient_1});
            return ((Patient)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking form of getPatient. The callback may run on a different thread from the
        /// caller.
        /// </summary>
        public System.IAsyncResult BegingetPatient(Patient Patient_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getPatient", new object[] {
                        Patient_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Patient deserialized for the call begun by BegingetPatient.
        /// </summary>
        public Patient EndgetPatient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Patient)(results[0]));
        }
        
        /// <summary>
        /// Sends a Patient array as a single part and returns a Report array. Nothing in this code
        /// pairs the indexes of the two arrays.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Report[] getPatientReports(Patient[] arrayOfPatient_1) {
            object[] results = this.Invoke("getPatientReports", new object[] {
                        arrayOfPatient_1});
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Begins getPatientReports with the whole Patient array in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetPatientReports(Patient[] arrayOfPatient_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getPatientReports", new object[] {
                        arrayOfPatient_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends BegingetPatientReports and casts slot 0 to Report[].
        /// </summary>
        public Report[] EndgetPatientReports(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Takes the same Patient array input as getPatientReports, but the reply is read as
        /// ReportEx[] instead of Report[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx[] getPatientReportsWithAllStatus(Patient[] arrayOfPatient_1) {
            object[] results = this.Invoke("getPatientReportsWithAllStatus", new object[] {
                        arrayOfPatient_1});
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins getPatientReportsWithAllStatus with the Patient array as its only part.
        /// </summary>
        public System.IAsyncResult BegingetPatientReportsWithAllStatus(Patient[] arrayOfPatient_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getPatientReportsWithAllStatus", new object[] {
                        arrayOfPatient_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx array of the completed call.
        /// </summary>
        public ReportEx[] EndgetPatientReportsWithAllStatus(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Sends two strings in order and returns a single Physician. A null result passes through
        /// the reference cast unchanged.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Physician getPhysicianFromExternalId(string String_1, string String_2) {
            object[] results = this.Invoke("getPhysicianFromExternalId", new object[] {
                        String_1,
                        String_2});
            return ((Physician)(results[0]));
        }
        
        /// <summary>
        /// Begins getPhysicianFromExternalId with String_1 in slot 0 and String_2 in slot 1.
        /// </summary>
        public System.IAsyncResult BegingetPhysicianFromExternalId(string String_1, string String_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getPhysicianFromExternalId", new object[] {
                        String_1,
                        String_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends BegingetPhysicianFromExternalId and returns the Physician from slot 0.
        /// </summary>
        public Physician EndgetPhysicianFromExternalId(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Physician)(results[0]));
        }
        
        /// <summary>
        /// One string in, one Physician out, read from the result accessor.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Physician getPhysicianFromUsername(string String_1) {
            object[] results = this.Invoke("getPhysicianFromUsername", new object[] {
                        String_1});
            return ((Physician)(results[0]));
        }
        
        /// <summary>
        /// Starts getPhysicianFromUsername asynchronously with its single string argument.
        /// </summary>
        public System.IAsyncResult BegingetPhysicianFromUsername(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getPhysicianFromUsername", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Physician for the finished call, or null.
        /// </summary>
        public Physician EndgetPhysicianFromUsername(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Physician)(results[0]));
        }
        
        /// <summary>
        /// Parameterless fetch of ReportEx[]. getQAManagementReportsCount is a separate call, and
        /// nothing here keeps the list and the count consistent between calls.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx[] getQAManagementReports() {
            object[] results = this.Invoke("getQAManagementReports", new object[0]);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins getQAManagementReports with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetQAManagementReports(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getQAManagementReports", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to ReportEx[] when the asynchronous call completes.
        /// </summary>
        public ReportEx[] EndgetQAManagementReports(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Returns an int count with no request arguments. It is read independently of
        /// getQAManagementReports, and the code does not tie the two together.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int getQAManagementReportsCount() {
            object[] results = this.Invoke("getQAManagementReportsCount", new object[0]);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins the count request; only callback and state are passed.
        /// </summary>
        public System.IAsyncResult BegingetQAManagementReportsCount(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getQAManagementReportsCount", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the count. An InvalidCastException follows if slot 0 holds anything other than a
        /// boxed int.
        /// </summary>
        public int EndgetQAManagementReportsCount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends two ints in slots 0 and 1 and gets a string back. On this side, only the order of
        /// int_1 and int_2 distinguishes them.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public string getQAReason(int int_1, int int_2) {
            object[] results = this.Invoke("getQAReason", new object[] {
                        int_1,
                        int_2});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Begins getQAReason. Both ints are boxed into the argument array in declared order.
        /// </summary>
        public System.IAsyncResult BegingetQAReason(int int_1, int int_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getQAReason", new object[] {
                        int_1,
                        int_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string of the finished getQAReason call.
        /// </summary>
        public string EndgetQAReason(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Like getQAManagementReports, a parameterless ReportEx[] fetch under its own operation
        /// name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx[] getQAReports() {
            object[] results = this.Invoke("getQAReports", new object[0]);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins getQAReports with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetQAReports(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getQAReports", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx array for the call started by BegingetQAReports.
        /// </summary>
        public ReportEx[] EndgetQAReports(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Parameterless int count, read by a separate call from getQAReports.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int getQAReportsCount() {
            object[] results = this.Invoke("getQAReportsCount", new object[0]);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins getQAReportsCount without arguments.
        /// </summary>
        public System.IAsyncResult BegingetQAReportsCount(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getQAReportsCount", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int from the completed count call.
        /// </summary>
        public int EndgetQAReportsCount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a TransAccount and returns QAReviewer[]. TransAccount is a different type from the
        /// class-level TransAccountSetting.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public QAReviewer[] getQAReviewers(TransAccount TransAccount_1) {
            object[] results = this.Invoke("getQAReviewers", new object[] {
                        TransAccount_1});
            return ((QAReviewer[])(results[0]));
        }
        
        /// <summary>
        /// Begins getQAReviewers with the TransAccount placed in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetQAReviewers(TransAccount TransAccount_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getQAReviewers", new object[] {
                        TransAccount_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the QAReviewer array of the completed getQAReviewers call.
        /// </summary>
        public QAReviewer[] EndgetQAReviewers(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((QAReviewer[])(results[0]));
        }
        
        /// <summary>
        /// One Patient in, a Physician array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Physician[] getReferringPhysiciansForPatient(Patient Patient_1) {
            object[] results = this.Invoke("getReferringPhysiciansForPatient", new object[] {
                        Patient_1});
            return ((Physician[])(results[0]));
        }
        
        /// <summary>
        /// Begins getReferringPhysiciansForPatient with Patient_1 as the only part.
        /// </summary>
        public System.IAsyncResult BegingetReferringPhysiciansForPatient(Patient Patient_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReferringPhysiciansForPatient", new object[] {
                        Patient_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Physician[] produced by BegingetReferringPhysiciansForPatient.
        /// </summary>
        public Physician[] EndgetReferringPhysiciansForPatient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Physician[])(results[0]));
        }
        
        /// <summary>
        /// Parameterless Report[] fetch. The deserialized array is returned without copying, so the
        /// caller owns it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Report[] getRejectedReports() {
            object[] results = this.Invoke("getRejectedReports", new object[0]);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Begins getRejectedReports with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetRejectedReports(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getRejectedReports", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Ends the call and returns slot 0 as Report[].
        /// </summary>
        public Report[] EndgetRejectedReports(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Returns the same Report[] type as getRejectedReports, not ReportEx[], despite the
        /// suffix; only the operation name differs on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Report[] getRejectedReportsEx() {
            object[] results = this.Invoke("getRejectedReportsEx", new object[0]);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Begins getRejectedReportsEx without arguments.
        /// </summary>
        public System.IAsyncResult BegingetRejectedReportsEx(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getRejectedReportsEx", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Report array from the finished getRejectedReportsEx call.
        /// </summary>
        public Report[] EndgetRejectedReportsEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Count call named after getRejectedReportsEx. It returns an int read independently of
        /// that list.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int getRejectedReportsExCount() {
            object[] results = this.Invoke("getRejectedReportsExCount", new object[0]);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins the count request with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetRejectedReportsExCount(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getRejectedReportsExCount", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int count from slot 0.
        /// </summary>
        public int EndgetRejectedReportsExCount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a Report array and receives bytes encoded as base64Binary. They come back as raw
        /// decoded data, with no interpretation of their format here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result", DataType="base64Binary")]
        public byte[] getReportBatch(Report[] arrayOfReport_1) {
            object[] results = this.Invoke("getReportBatch", new object[] {
                        arrayOfReport_1});
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// Begin form of getReportBatch. Base64 decoding still applies because the response shape
        /// comes from the return attribute on the blocking method.
        /// </summary>
        public System.IAsyncResult BegingetReportBatch(Report[] arrayOfReport_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportBatch", new object[] {
                        arrayOfReport_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the decoded byte array of the batch call.
        /// </summary>
        public byte[] EndgetReportBatch(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// One string in, a ReportFeedback array out. ReportFeedback is listed among the
        /// class-level SoapInclude types.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportFeedback[] getReportFeedbackList(string String_1) {
            object[] results = this.Invoke("getReportFeedbackList", new object[] {
                        String_1});
            return ((ReportFeedback[])(results[0]));
        }
        
        /// <summary>
        /// Begins getReportFeedbackList with String_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetReportFeedbackList(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportFeedbackList", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportFeedback[] of the finished call.
        /// </summary>
        public ReportFeedback[] EndgetReportFeedbackList(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportFeedback[])(results[0]));
        }
        
        /// <summary>
        /// Sends an int, a string and an int in that order and returns base64-decoded bytes. The
        /// mixed types must stay in their declared slots, because slot position decides which
        /// parameter each value fills.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result", DataType="base64Binary")]
        public byte[] getReportFile(int int_1, string String_2, int int_3) {
            object[] results = this.Invoke("getReportFile", new object[] {
                        int_1,
                        String_2,
                        int_3});
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// Begins getReportFile; the three values are boxed into the argument array as int, string,
        /// int.
        /// </summary>
        public System.IAsyncResult BegingetReportFile(int int_1, string String_2, int int_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportFile", new object[] {
                        int_1,
                        String_2,
                        int_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the decoded bytes of the completed getReportFile call.
        /// </summary>
        public byte[] EndgetReportFile(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// Extends getReportFile's argument list with two more strings, giving five positional
        /// parts, and returns base64-decoded bytes.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result", DataType="base64Binary")]
        public byte[] getReportFile2(int int_1, string String_2, int int_3, string String_4, string String_5) {
            object[] results = this.Invoke("getReportFile2", new object[] {
                        int_1,
                        String_2,
                        int_3,
                        String_4,
                        String_5});
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// Begins getReportFile2. The five values keep their declared order in slots 0 to 4.
        /// </summary>
        public System.IAsyncResult BegingetReportFile2(int int_1, string String_2, int int_3, string String_4, string String_5, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportFile2", new object[] {
                        int_1,
                        String_2,
                        int_3,
                        String_4,
                        String_5}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the decoded byte array of the five-argument call.
        /// </summary>
        public byte[] EndgetReportFile2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((byte[])(results[0]));
        }
        
        /// <summary>
        /// Report in, Report out. The reply object is separate and does not overwrite anything in
        /// Report_1.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Report getReportInformation(Report Report_1) {
            object[] results = this.Invoke("getReportInformation", new object[] {
                        Report_1});
            return ((Report)(results[0]));
        }
        
        /// <summary>
        /// Begins getReportInformation with Report_1 as the only part.
        /// </summary>
        public System.IAsyncResult BegingetReportInformation(Report Report_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportInformation", new object[] {
                        Report_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends BegingetReportInformation with a Report cast.
        /// </summary>
        public Report EndgetReportInformation(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Report)(results[0]));
        }
        
        /// <summary>
        /// ReportEx counterpart of getReportInformation, with the same single-object round-trip.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx getReportInformationEx(ReportEx ReportEx_1) {
            object[] results = this.Invoke("getReportInformationEx", new object[] {
                        ReportEx_1});
            return ((ReportEx)(results[0]));
        }
        
        /// <summary>
        /// Begins getReportInformationEx with ReportEx_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetReportInformationEx(ReportEx ReportEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportInformationEx", new object[] {
                        ReportEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx for the finished getReportInformationEx call.
        /// </summary>
        public ReportEx EndgetReportInformationEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx)(results[0]));
        }
        
        /// <summary>
        /// Sends a ReportEx plus two strings in slots 0, 1 and 2. The strings are ordinary RPC
        /// parts in the message body, not HTTP credentials on the proxy.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx getReportInformationWithAuthentication(ReportEx ReportEx_1, string String_2, string String_3) {
            object[] results = this.Invoke("getReportInformationWithAuthentication", new object[] {
                        ReportEx_1,
                        String_2,
                        String_3});
            return ((ReportEx)(results[0]));
        }
        
        /// <summary>
        /// Begins the call. The two strings follow the ReportEx in the argument array, as in the
        /// blocking form.
        /// </summary>
        public System.IAsyncResult BegingetReportInformationWithAuthentication(ReportEx ReportEx_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportInformationWithAuthentication", new object[] {
                        ReportEx_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx read from the finished call.
        /// </summary>
        public ReportEx EndgetReportInformationWithAuthentication(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx)(results[0]));
        }
        
        /// <summary>
        /// Int in, ScoreCard out; the same shape as getCurrentReportScorecard under a different
        /// operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ScoreCard getReportInterceptScorecard(int int_1) {
            object[] results = this.Invoke("getReportInterceptScorecard", new object[] {
                        int_1});
            return ((ScoreCard)(results[0]));
        }
        
        /// <summary>
        /// Begins getReportInterceptScorecard with int_1 boxed in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetReportInterceptScorecard(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportInterceptScorecard", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to ScoreCard for the call begun by BegingetReportInterceptScorecard.
        /// </summary>
        public ScoreCard EndgetReportInterceptScorecard(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ScoreCard)(results[0]));
        }

        /// <summary>
        /// Another int-to-ScoreCard operation. Its argument array is written on one line but is the
        /// same one-element array as its siblings'.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace = "http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace = "http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ScoreCard getReportRejectScorecard(int int_1)
        {
            object[] results = this.Invoke("getReportRejectScorecard", new object[] {int_1});
            return ((ScoreCard) (results[0]));
        }

        /// <summary>
        /// Begins getReportRejectScorecard with int_1 boxed into a one-element array.
        /// </summary>
        public System.IAsyncResult BegingetReportRejectScorecard(int int_1, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("getReportRejectScorecard", new object[] {int_1}, callback, asyncState);
        }

        /// <summary>
        /// Returns the ScoreCard of the finished call, or null.
        /// </summary>
        public ScoreCard EndgetReportRejectScorecard(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((ScoreCard) (results[0]));
        }
        
        /// <summary>
        /// A further int-to-ScoreCard operation, differing from the others only by the operation
        /// name sent.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ScoreCard getReportRequestScorecard(int int_1) {
            object[] results = this.Invoke("getReportRequestScorecard", new object[] {
                        int_1});
            return ((ScoreCard)(results[0]));
        }
        
        /// <summary>
        /// Begins getReportRequestScorecard with its single int argument.
        /// </summary>
        public System.IAsyncResult BegingetReportRequestScorecard(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportRequestScorecard", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ScoreCard of the finished getReportRequestScorecard call.
        /// </summary>
        public ScoreCard EndgetReportRequestScorecard(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ScoreCard)(results[0]));
        }
        
        /// <summary>
        /// One string in, a Report array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Report[] getReportsByVoiceId(string String_1) {
            object[] results = this.Invoke("getReportsByVoiceId", new object[] {
                        String_1});
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Begins getReportsByVoiceId with String_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetReportsByVoiceId(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportsByVoiceId", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Ends BegingetReportsByVoiceId with a Report[] cast.
        /// </summary>
        public Report[] EndgetReportsByVoiceId(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Takes the same single string input as getReportsByVoiceId, but reads ReportEx[] from a
        /// separate operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx[] getReportsExByVoiceIdWithAllStatus(string String_1) {
            object[] results = this.Invoke("getReportsExByVoiceIdWithAllStatus", new object[] {
                        String_1});
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins getReportsExByVoiceIdWithAllStatus with String_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetReportsExByVoiceIdWithAllStatus(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getReportsExByVoiceIdWithAllStatus", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx array of the finished call.
        /// </summary>
        public ReportEx[] EndgetReportsExByVoiceIdWithAllStatus(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Report in, RoutingSlip[] out. getOrderRoutingSlip returns the same element type from an
        /// Order input instead.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RoutingSlip[] getRoutingSlips(Report Report_1) {
            object[] results = this.Invoke("getRoutingSlips", new object[] {
                        Report_1});
            return ((RoutingSlip[])(results[0]));
        }
        
        /// <summary>
        /// Begins getRoutingSlips with Report_1 as the only part.
        /// </summary>
        public System.IAsyncResult BegingetRoutingSlips(Report Report_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getRoutingSlips", new object[] {
                        Report_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns slot 0 as RoutingSlip[].
        /// </summary>
        public RoutingSlip[] EndgetRoutingSlips(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RoutingSlip[])(results[0]));
        }
        
        /// <summary>
        /// Sends two strings and a bool, in that order, and returns one Template.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Template getTemplate(string String_1, string String_2, bool boolean_3) {
            object[] results = this.Invoke("getTemplate", new object[] {
                        String_1,
                        String_2,
                        boolean_3});
            return ((Template)(results[0]));
        }
        
        /// <summary>
        /// Begins getTemplate. The bool is boxed into slot 2 of the argument array.
        /// </summary>
        public System.IAsyncResult BegingetTemplate(string String_1, string String_2, bool boolean_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getTemplate", new object[] {
                        String_1,
                        String_2,
                        boolean_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Template of the completed getTemplate call.
        /// </summary>
        public Template EndgetTemplate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Template)(results[0]));
        }
        
        /// <summary>
        /// Sends one string and a bool and returns a Template array; the argument list is
        /// getTemplate's without its second string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Template[] getTemplates(string String_1, bool boolean_2) {
            object[] results = this.Invoke("getTemplates", new object[] {
                        String_1,
                        boolean_2});
            return ((Template[])(results[0]));
        }
        
        /// <summary>
        /// Begins getTemplates with String_1 in slot 0 and boolean_2 in slot 1.
        /// </summary>
        public System.IAsyncResult BegingetTemplates(string String_1, bool boolean_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getTemplates", new object[] {
                        String_1,
                        boolean_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts slot 0 to Template[].
        /// </summary>
        public Template[] EndgetTemplates(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Template[])(results[0]));
        }
        
        /// <summary>
        /// One string in, TransAccountSetting[] out. The element type is also in the class-level
        /// SoapInclude list.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public TransAccountSetting[] getTransAccountSettings(string String_1) {
            object[] results = this.Invoke("getTransAccountSettings", new object[] {
                        String_1});
            return ((TransAccountSetting[])(results[0]));
        }
        
        /// <summary>
        /// Begins getTransAccountSettings with its single string argument.
        /// </summary>
        public System.IAsyncResult BegingetTransAccountSettings(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getTransAccountSettings", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the TransAccountSetting array of the finished call.
        /// </summary>
        public TransAccountSetting[] EndgetTransAccountSettings(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((TransAccountSetting[])(results[0]));
        }
        
        /// <summary>
        /// Sends one VoiceWorktype and reads a Transcriptionist array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Transcriptionist[] getTranscriptionistThatCanTranscribe(VoiceWorktype VoiceWorktype_1) {
            object[] results = this.Invoke("getTranscriptionistThatCanTranscribe", new object[] {
                        VoiceWorktype_1});
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Begins the call with VoiceWorktype_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetTranscriptionistThatCanTranscribe(VoiceWorktype VoiceWorktype_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getTranscriptionistThatCanTranscribe", new object[] {
                        VoiceWorktype_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Transcriptionist[] from the completed call.
        /// </summary>
        public Transcriptionist[] EndgetTranscriptionistThatCanTranscribe(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Transcriptionist[])(results[0]));
        }
        
        /// <summary>
        /// Parameterless; returns the Account read from the reply's result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Account getUserAccount() {
            object[] results = this.Invoke("getUserAccount", new object[0]);
            return ((Account)(results[0]));
        }
        
        /// <summary>
        /// Begins getUserAccount with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetUserAccount(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getUserAccount", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Ends BegingetUserAccount with an Account cast.
        /// </summary>
        public Account EndgetUserAccount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Account)(results[0]));
        }
        
        /// <summary>
        /// Parameterless call that unboxes an int from the result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int getUserId() {
            object[] results = this.Invoke("getUserId", new object[0]);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins getUserId without arguments.
        /// </summary>
        public System.IAsyncResult BegingetUserId(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getUserId", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int; a null slot would make the unboxing cast throw a
        /// NullReferenceException.
        /// </summary>
        public int EndgetUserId(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// No arguments, PreferredRule[] back. PreferredRule is one of the SoapInclude types on the
        /// class.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public PreferredRule[] getUserPreferredRules() {
            object[] results = this.Invoke("getUserPreferredRules", new object[0]);
            return ((PreferredRule[])(results[0]));
        }
        
        /// <summary>
        /// Begins getUserPreferredRules with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetUserPreferredRules(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getUserPreferredRules", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the PreferredRule array of the finished call.
        /// </summary>
        public PreferredRule[] EndgetUserPreferredRules(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((PreferredRule[])(results[0]));
        }
        
        /// <summary>
        /// Parameterless; returns one UserRelationships object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public UserRelationships getUserRelationships() {
            object[] results = this.Invoke("getUserRelationships", new object[0]);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Begins getUserRelationships with an empty argument array.
        /// </summary>
        public System.IAsyncResult BegingetUserRelationships(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getUserRelationships", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the UserRelationships for the call started by BegingetUserRelationships.
        /// </summary>
        public UserRelationships EndgetUserRelationships(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Same empty argument list and UserRelationships result as getUserRelationships, under its
        /// own operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public UserRelationships getUserRelationshipsEx() {
            object[] results = this.Invoke("getUserRelationshipsEx", new object[0]);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Begins getUserRelationshipsEx without arguments.
        /// </summary>
        public System.IAsyncResult BegingetUserRelationshipsEx(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getUserRelationshipsEx", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the UserRelationships of the finished Ex call.
        /// </summary>
        public UserRelationships EndgetUserRelationshipsEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// One int in, one Voice out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice getVoice(int int_1) {
            object[] results = this.Invoke("getVoice", new object[] {
                        int_1});
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Begins getVoice with int_1 boxed in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetVoice(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoice", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice from slot 0, possibly null.
        /// </summary>
        public Voice EndgetVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Sends a Voice and returns a VoiceFile object. The two are distinct types, and no
        /// conversion is done here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceFile getVoiceFile(Voice Voice_1) {
            object[] results = this.Invoke("getVoiceFile", new object[] {
                        Voice_1});
            return ((VoiceFile)(results[0]));
        }
        
        /// <summary>
        /// Begins getVoiceFile with Voice_1 as the only part.
        /// </summary>
        public System.IAsyncResult BegingetVoiceFile(Voice Voice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoiceFile", new object[] {
                        Voice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceFile of the finished call.
        /// </summary>
        public VoiceFile EndgetVoiceFile(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceFile)(results[0]));
        }
        
        /// <summary>
        /// Voice in, Voice out. The returned Voice is a new deserialized object, separate from
        /// Voice_1.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice getVoiceNotesAndHistory(Voice Voice_1) {
            object[] results = this.Invoke("getVoiceNotesAndHistory", new object[] {
                        Voice_1});
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Begins getVoiceNotesAndHistory with Voice_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetVoiceNotesAndHistory(Voice Voice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoiceNotesAndHistory", new object[] {
                        Voice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice read for the completed call.
        /// </summary>
        public Voice EndgetVoiceNotesAndHistory(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// One string in, a Voice array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice[] getVoices(string String_1) {
            object[] results = this.Invoke("getVoices", new object[] {
                        String_1});
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Begins getVoices with String_1 as the only part.
        /// </summary>
        public System.IAsyncResult BegingetVoices(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoices", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice[] of the finished getVoices call.
        /// </summary>
        public Voice[] EndgetVoices(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Takes the same string input as getVoices but returns an int count from a separate
        /// operation. The code does not tie the count to an earlier getVoices result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int getVoicesCount(string String_1) {
            object[] results = this.Invoke("getVoicesCount", new object[] {
                        String_1});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins getVoicesCount with its single string argument.
        /// </summary>
        public System.IAsyncResult BegingetVoicesCount(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoicesCount", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int count of the finished call.
        /// </summary>
        public int EndgetVoicesCount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a VoiceWorktype array as one part and reads back Voice[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice[] getVoicesForVoiceWorktypes(VoiceWorktype[] arrayOfVoiceWorktype_1) {
            object[] results = this.Invoke("getVoicesForVoiceWorktypes", new object[] {
                        arrayOfVoiceWorktype_1});
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Begins getVoicesForVoiceWorktypes with the whole array in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetVoicesForVoiceWorktypes(VoiceWorktype[] arrayOfVoiceWorktype_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoicesForVoiceWorktypes", new object[] {
                        arrayOfVoiceWorktype_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice array of the finished call.
        /// </summary>
        public Voice[] EndgetVoicesForVoiceWorktypes(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice[])(results[0]));
        }

        /// <summary>
        /// Count call for getVoicesForVoiceWorktypes: it takes the same VoiceWorktype array and
        /// unboxes an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace = "http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace = "http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int getVoicesForVoiceWorktypesCount(VoiceWorktype[] arrayOfVoiceWorktype_1)
        {
            object[] results = this.Invoke("getVoicesForVoiceWorktypesCount", new object[] {arrayOfVoiceWorktype_1});
            return ((int) (results[0]));
        }

        /// <summary>
        /// Begins the count call. The array is the only element of the argument array, so it is
        /// sent as one part, not spread across slots.
        /// </summary>
        public System.IAsyncResult BegingetVoicesForVoiceWorktypesCount(VoiceWorktype[] arrayOfVoiceWorktype_1, System.AsyncCallback callback, object asyncState)
        {
            return this.BeginInvoke("getVoicesForVoiceWorktypesCount", new object[] {arrayOfVoiceWorktype_1},
                callback, asyncState);
        }

        /// <summary>
        /// Unboxes the int produced by the count call.
        /// </summary>
        public int EndgetVoicesForVoiceWorktypesCount(System.IAsyncResult asyncResult)
        {
            object[] results = this.EndInvoke(asyncResult);
            return ((int) (results[0]));
        }

        /// <summary>
        /// One string in, a Voice array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice[] getVoicesSinceLastRevokedDate(string String_1) {
            object[] results = this.Invoke("getVoicesSinceLastRevokedDate", new object[] {
                        String_1});
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Begins getVoicesSinceLastRevokedDate with String_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BegingetVoicesSinceLastRevokedDate(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getVoicesSinceLastRevokedDate", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice[] of the finished call.
        /// </summary>
        public Voice[] EndgetVoicesSinceLastRevokedDate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Sends a Voice array, an int and a VoiceNote in slots 0 to 2 and returns
        /// VoiceRequestStatus[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] incompleteVoice(Voice[] arrayOfVoice_1, int int_2, VoiceNote VoiceNote_3) {
            object[] results = this.Invoke("incompleteVoice", new object[] {
                        arrayOfVoice_1,
                        int_2,
                        VoiceNote_3});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins incompleteVoice. The three values keep the same slot order as the blocking
        /// method.
        /// </summary>
        public System.IAsyncResult BeginincompleteVoice(Voice[] arrayOfVoice_1, int int_2, VoiceNote VoiceNote_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("incompleteVoice", new object[] {
                        arrayOfVoice_1,
                        int_2,
                        VoiceNote_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array once the call completes.
        /// </summary>
        public VoiceRequestStatus[] EndincompleteVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Report and ReportNote in, ReportNote out. The returned note is a new object from the
        /// reply, not ReportNote_2.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportNote insertReportNote(Report Report_1, ReportNote ReportNote_2) {
            object[] results = this.Invoke("insertReportNote", new object[] {
                        Report_1,
                        ReportNote_2});
            return ((ReportNote)(results[0]));
        }
        
        /// <summary>
        /// Begins insertReportNote with Report_1 in slot 0 and the note in slot 1.
        /// </summary>
        public System.IAsyncResult BegininsertReportNote(Report Report_1, ReportNote ReportNote_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("insertReportNote", new object[] {
                        Report_1,
                        ReportNote_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportNote of the finished insert.
        /// </summary>
        public ReportNote EndinsertReportNote(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportNote)(results[0]));
        }
        
        /// <summary>
        /// Same as insertReportNote with an extra int in slot 2; otherwise the same ReportNote
        /// round-trip.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportNote insertReportNoteEx(Report Report_1, ReportNote ReportNote_2, int int_3) {
            object[] results = this.Invoke("insertReportNoteEx", new object[] {
                        Report_1,
                        ReportNote_2,
                        int_3});
            return ((ReportNote)(results[0]));
        }
        
        /// <summary>
        /// Begins insertReportNoteEx with its three values in declared order.
        /// </summary>
        public System.IAsyncResult BegininsertReportNoteEx(Report Report_1, ReportNote ReportNote_2, int int_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("insertReportNoteEx", new object[] {
                        Report_1,
                        ReportNote_2,
                        int_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportNote of the completed Ex insert.
        /// </summary>
        public ReportNote EndinsertReportNoteEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportNote)(results[0]));
        }
        
        /// <summary>
        /// Voice and VoiceNote in, VoiceNote out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceNote insertVoiceNote(Voice Voice_1, VoiceNote VoiceNote_2) {
            object[] results = this.Invoke("insertVoiceNote", new object[] {
                        Voice_1,
                        VoiceNote_2});
            return ((VoiceNote)(results[0]));
        }
        
        /// <summary>
        /// Begins insertVoiceNote with Voice_1 in slot 0 and the note in slot 1.
        /// </summary>
        public System.IAsyncResult BegininsertVoiceNote(Voice Voice_1, VoiceNote VoiceNote_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("insertVoiceNote", new object[] {
                        Voice_1,
                        VoiceNote_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceNote deserialized for the finished call.
        /// </summary>
        public VoiceNote EndinsertVoiceNote(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceNote)(results[0]));
        }
        
        /// <summary>
        /// A bool goes out and a bool comes back as separate values: boolean_1 in slot 0, and the
        /// reply in the result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public bool isNodeOnline(bool boolean_1) {
            object[] results = this.Invoke("isNodeOnline", new object[] {
                        boolean_1});
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Begins isNodeOnline with the bool boxed into slot 0.
        /// </summary>
        public System.IAsyncResult BeginisNodeOnline(bool boolean_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("isNodeOnline", new object[] {
                        boolean_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the bool reply of the finished call.
        /// </summary>
        public bool EndisNodeOnline(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// One string in, a Voice array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice[] listLastDictations(string String_1) {
            object[] results = this.Invoke("listLastDictations", new object[] {
                        String_1});
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Begins listLastDictations with String_1 as the only part.
        /// </summary>
        public System.IAsyncResult BeginlistLastDictations(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("listLastDictations", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice[] of the completed call.
        /// </summary>
        public Voice[] EndlistLastDictations(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// One string in, Voice[] out. The time span in the operation name is not represented by
        /// any argument sent from here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice[] listNoDictationForLastFortyEightBusinessHours(string String_1) {
            object[] results = this.Invoke("listNoDictationForLastFortyEightBusinessHours", new object[] {
                        String_1});
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Begins the call with its single string argument.
        /// </summary>
        public System.IAsyncResult BeginlistNoDictationForLastFortyEightBusinessHours(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("listNoDictationForLastFortyEightBusinessHours", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice array of the finished call.
        /// </summary>
        public Voice[] EndlistNoDictationForLastFortyEightBusinessHours(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Sends three strings and reads no result. With a void signature, the caller learns of
        /// failure only through an exception from Invoke.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void mergeMrn(string String_1, string String_2, string String_3) {
            this.Invoke("mergeMrn", new object[] {
                        String_1,
                        String_2,
                        String_3});
        }
        
        /// <summary>
        /// Begins mergeMrn; the three strings fill slots 0 to 2 in order.
        /// </summary>
        public System.IAsyncResult BeginmergeMrn(string String_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("mergeMrn", new object[] {
                        String_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Still call this after BeginmergeMrn, so that a fault in the call is rethrown and
        /// observed.
        /// </summary>
        public void EndmergeMrn(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Sends one OrderEx and receives an OrderEx array, so a single input can yield several
        /// objects in the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OrderEx[] processCancelOrder(OrderEx OrderEx_1) {
            object[] results = this.Invoke("processCancelOrder", new object[] {
                        OrderEx_1});
            return ((OrderEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins processCancelOrder with OrderEx_1 as the only part.
        /// </summary>
        public System.IAsyncResult BeginprocessCancelOrder(OrderEx OrderEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("processCancelOrder", new object[] {
                        OrderEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the OrderEx array of the finished call.
        /// </summary>
        public OrderEx[] EndprocessCancelOrder(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OrderEx[])(results[0]));
        }
        
        /// <summary>
        /// Sends one Report and expects no result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void purgeTransThread(Report Report_1) {
            this.Invoke("purgeTransThread", new object[] {
                        Report_1});
        }
        
        /// <summary>
        /// Begins purgeTransThread with Report_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BeginpurgeTransThread(Report Report_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("purgeTransThread", new object[] {
                        Report_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for BeginpurgeTransThread to finish and rethrows any error.
        /// </summary>
        public void EndpurgeTransThread(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Voice array in, VoiceRequestStatus array out. The mixed casing in the operation name
        /// must be kept exactly, because the lookup matches the method name exactly.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] putVoiceinQA(Voice[] arrayOfVoice_1) {
            object[] results = this.Invoke("putVoiceinQA", new object[] {
                        arrayOfVoice_1});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins putVoiceinQA with the Voice array as one part.
        /// </summary>
        public System.IAsyncResult BeginputVoiceinQA(Voice[] arrayOfVoice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("putVoiceinQA", new object[] {
                        arrayOfVoice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array of the finished call.
        /// </summary>
        public VoiceRequestStatus[] EndputVoiceinQA(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Sends one int and expects no result. Any SOAP fault the service returns surfaces from
        /// Invoke as a SoapException.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void raiseException(int int_1) {
            this.Invoke("raiseException", new object[] {
                        int_1});
        }
        
        /// <summary>
        /// Begins raiseException with int_1 boxed in slot 0.
        /// </summary>
        public System.IAsyncResult BeginraiseException(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("raiseException", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows, as a SoapException, any fault returned for the asynchronous call.
        /// </summary>
        public void EndraiseException(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Parameterless call returning UserRelationships, under a name distinct from
        /// getUserRelationships.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public UserRelationships refreshUserRelationships() {
            object[] results = this.Invoke("refreshUserRelationships", new object[0]);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Begins refreshUserRelationships with an empty argument array.
        /// </summary>
        public System.IAsyncResult BeginrefreshUserRelationships(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("refreshUserRelationships", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the UserRelationships of the finished refresh.
        /// </summary>
        public UserRelationships EndrefreshUserRelationships(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Same empty argument list and result type as refreshUserRelationships, under its own
        /// operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public UserRelationships refreshUserRelationshipsEx() {
            object[] results = this.Invoke("refreshUserRelationshipsEx", new object[0]);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Begins refreshUserRelationshipsEx without arguments.
        /// </summary>
        public System.IAsyncResult BeginrefreshUserRelationshipsEx(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("refreshUserRelationshipsEx", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Returns the UserRelationships of the finished Ex refresh.
        /// </summary>
        public UserRelationships EndrefreshUserRelationshipsEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((UserRelationships)(results[0]));
        }
        
        /// <summary>
        /// Sends a Report plus three strings, all by position, and reads no result. The strings go
        /// into the SOAP body as RPC parts.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void rejectReportWithAuthentication(Report Report_1, string String_2, string String_3, string String_4) {
            this.Invoke("rejectReportWithAuthentication", new object[] {
                        Report_1,
                        String_2,
                        String_3,
                        String_4});
        }
        
        /// <summary>
        /// Begins the reject call; the Report and the three strings keep their declared slot order.
        /// </summary>
        public System.IAsyncResult BeginrejectReportWithAuthentication(Report Report_1, string String_2, string String_3, string String_4, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("rejectReportWithAuthentication", new object[] {
                        Report_1,
                        String_2,
                        String_3,
                        String_4}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the reject call and surfaces errors; there is no value to return.
        /// </summary>
        public void EndrejectReportWithAuthentication(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Sends a Voice array and an int and returns a VoiceRequestStatus array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] reserveVoice(Voice[] arrayOfVoice_1, int int_2) {
            object[] results = this.Invoke("reserveVoice", new object[] {
                        arrayOfVoice_1,
                        int_2});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins reserveVoice with the array in slot 0 and int_2 in slot 1.
        /// </summary>
        public System.IAsyncResult BeginreserveVoice(Voice[] arrayOfVoice_1, int int_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("reserveVoice", new object[] {
                        arrayOfVoice_1,
                        int_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array of the finished call.
        /// </summary>
        public VoiceRequestStatus[] EndreserveVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Voice array in, VoiceRequestStatus array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] returnToTelsarix(Voice[] arrayOfVoice_1) {
            object[] results = this.Invoke("returnToTelsarix", new object[] {
                        arrayOfVoice_1});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins the call with the Voice array as its only part.
        /// </summary>
        public System.IAsyncResult BeginreturnToTelsarix(Voice[] arrayOfVoice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("returnToTelsarix", new object[] {
                        arrayOfVoice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the status array of the completed call.
        /// </summary>
        public VoiceRequestStatus[] EndreturnToTelsarix(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Same Voice[] to VoiceRequestStatus[] shape as the other batch voice operations, under
        /// its own name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] returnToPool(Voice[] arrayOfVoice_1) {
            object[] results = this.Invoke("returnToPool", new object[] {
                        arrayOfVoice_1});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins returnToPool with the Voice array in slot 0.
        /// </summary>
        public System.IAsyncResult BeginreturnToPool(Voice[] arrayOfVoice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("returnToPool", new object[] {
                        arrayOfVoice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array of the finished call.
        /// </summary>
        public VoiceRequestStatus[] EndreturnToPool(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Sends one AccountSearchCriteria and returns Account[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Account[] searchAccounts(AccountSearchCriteria AccountSearchCriteria_1) {
            object[] results = this.Invoke("searchAccounts", new object[] {
                        AccountSearchCriteria_1});
            return ((Account[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchAccounts with the criteria object as the only part.
        /// </summary>
        public System.IAsyncResult BeginsearchAccounts(AccountSearchCriteria AccountSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchAccounts", new object[] {
                        AccountSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Account array of the finished search.
        /// </summary>
        public Account[] EndsearchAccounts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Account[])(results[0]));
        }
        
        /// <summary>
        /// One string in, one string out. The reply is left as raw text for the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public string searchByTag(string String_1) {
            object[] results = this.Invoke("searchByTag", new object[] {
                        String_1});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Begins searchByTag with String_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BeginsearchByTag(string String_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchByTag", new object[] {
                        String_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply, or null.
        /// </summary>
        public string EndsearchByTag(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// OrderSearchCriteria in, Order[] out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Order[] searchOrder(OrderSearchCriteria OrderSearchCriteria_1) {
            object[] results = this.Invoke("searchOrder", new object[] {
                        OrderSearchCriteria_1});
            return ((Order[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchOrder with its criteria object.
        /// </summary>
        public System.IAsyncResult BeginsearchOrder(OrderSearchCriteria OrderSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchOrder", new object[] {
                        OrderSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Order array of the finished search.
        /// </summary>
        public Order[] EndsearchOrder(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Order[])(results[0]));
        }
        
        /// <summary>
        /// Takes OrderSearchCriteriaEx rather than OrderSearchCriteria but returns the same Order[]
        /// type.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Order[] searchOrderEx(OrderSearchCriteriaEx OrderSearchCriteriaEx_1) {
            object[] results = this.Invoke("searchOrderEx", new object[] {
                        OrderSearchCriteriaEx_1});
            return ((Order[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchOrderEx with the Ex criteria in slot 0.
        /// </summary>
        public System.IAsyncResult BeginsearchOrderEx(OrderSearchCriteriaEx OrderSearchCriteriaEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchOrderEx", new object[] {
                        OrderSearchCriteriaEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Order array of the completed Ex search.
        /// </summary>
        public Order[] EndsearchOrderEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Order[])(results[0]));
        }
        
        /// <summary>
        /// PatientSearchCriteria in, Patient[] out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Patient[] searchPatients(PatientSearchCriteria PatientSearchCriteria_1) {
            object[] results = this.Invoke("searchPatients", new object[] {
                        PatientSearchCriteria_1});
            return ((Patient[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchPatients with its criteria object.
        /// </summary>
        public System.IAsyncResult BeginsearchPatients(PatientSearchCriteria PatientSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchPatients", new object[] {
                        PatientSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Patient array of the finished search.
        /// </summary>
        public Patient[] EndsearchPatients(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Patient[])(results[0]));
        }
        
        /// <summary>
        /// Same criteria type and Patient[] result as searchPatients, under its own operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Patient[] searchPatientsWithReports(PatientSearchCriteria PatientSearchCriteria_1) {
            object[] results = this.Invoke("searchPatientsWithReports", new object[] {
                        PatientSearchCriteria_1});
            return ((Patient[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchPatientsWithReports with the criteria in slot 0.
        /// </summary>
        public System.IAsyncResult BeginsearchPatientsWithReports(PatientSearchCriteria PatientSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchPatientsWithReports", new object[] {
                        PatientSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Patient array of the completed call.
        /// </summary>
        public Patient[] EndsearchPatientsWithReports(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Patient[])(results[0]));
        }
        
        /// <summary>
        /// PhysicianSearchCriteria in, Physician[] out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Physician[] searchPhysicians(PhysicianSearchCriteria PhysicianSearchCriteria_1) {
            object[] results = this.Invoke("searchPhysicians", new object[] {
                        PhysicianSearchCriteria_1});
            return ((Physician[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchPhysicians with its criteria object.
        /// </summary>
        public System.IAsyncResult BeginsearchPhysicians(PhysicianSearchCriteria PhysicianSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchPhysicians", new object[] {
                        PhysicianSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Physician array of the finished search.
        /// </summary>
        public Physician[] EndsearchPhysicians(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Physician[])(results[0]));
        }
        
        /// <summary>
        /// ReportSearchCriteria in, one ResultsetHolder out rather than an array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ResultsetHolder searchReport2(ReportSearchCriteria ReportSearchCriteria_1) {
            object[] results = this.Invoke("searchReport2", new object[] {
                        ReportSearchCriteria_1});
            return ((ResultsetHolder)(results[0]));
        }
        
        /// <summary>
        /// Begins searchReport2 with the criteria as the only part.
        /// </summary>
        public System.IAsyncResult BeginsearchReport2(ReportSearchCriteria ReportSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchReport2", new object[] {
                        ReportSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ResultsetHolder of the finished call.
        /// </summary>
        public ResultsetHolder EndsearchReport2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ResultsetHolder)(results[0]));
        }
        
        /// <summary>
        /// Sends a ReportSearchCriteria plus two strings in slots 0 to 2 and returns ReportEx[].
        /// The strings are body parts, not proxy credentials.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx[] searchReportWithAuthentication(ReportSearchCriteria ReportSearchCriteria_1, string String_2, string String_3) {
            object[] results = this.Invoke("searchReportWithAuthentication", new object[] {
                        ReportSearchCriteria_1,
                        String_2,
                        String_3});
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins the call; the criteria and both strings keep their declared order.
        /// </summary>
        public System.IAsyncResult BeginsearchReportWithAuthentication(ReportSearchCriteria ReportSearchCriteria_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchReportWithAuthentication", new object[] {
                        ReportSearchCriteria_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx array of the completed search.
        /// </summary>
        public ReportEx[] EndsearchReportWithAuthentication(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// ReportWorktypeSearchCriteria in, ReportWorktype[] out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportWorktype[] searchReportWorktype(ReportWorktypeSearchCriteria ReportWorktypeSearchCriteria_1) {
            object[] results = this.Invoke("searchReportWorktype", new object[] {
                        ReportWorktypeSearchCriteria_1});
            return ((ReportWorktype[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchReportWorktype with its criteria object.
        /// </summary>
        public System.IAsyncResult BeginsearchReportWorktype(ReportWorktypeSearchCriteria ReportWorktypeSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchReportWorktype", new object[] {
                        ReportWorktypeSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportWorktype array of the finished search.
        /// </summary>
        public ReportWorktype[] EndsearchReportWorktype(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportWorktype[])(results[0]));
        }
        
        /// <summary>
        /// VoiceSearchCriteria in, Voice[] out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice[] searchVoices(VoiceSearchCriteria VoiceSearchCriteria_1) {
            object[] results = this.Invoke("searchVoices", new object[] {
                        VoiceSearchCriteria_1});
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// Begins searchVoices with the criteria in slot 0.
        /// </summary>
        public System.IAsyncResult BeginsearchVoices(VoiceSearchCriteria VoiceSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("searchVoices", new object[] {
                        VoiceSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice array of the completed search.
        /// </summary>
        public Voice[] EndsearchVoices(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice[])(results[0]));
        }
        
        /// <summary>
        /// ReportEx and int in, int out; the same argument shape as ReserveForQAUser and
        /// SendReportForReview.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int selectReportForQa(ReportEx ReportEx_1, int int_2) {
            object[] results = this.Invoke("selectReportForQa", new object[] {
                        ReportEx_1,
                        int_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins selectReportForQa with ReportEx_1 in slot 0 and int_2 in slot 1.
        /// </summary>
        public System.IAsyncResult BeginselectReportForQa(ReportEx ReportEx_1, int int_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("selectReportForQa", new object[] {
                        ReportEx_1,
                        int_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished call.
        /// </summary>
        public int EndselectReportForQa(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Voice array in, VoiceRequestStatus array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] selectVoice(Voice[] arrayOfVoice_1) {
            object[] results = this.Invoke("selectVoice", new object[] {
                        arrayOfVoice_1});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins selectVoice with the Voice array as one part.
        /// </summary>
        public System.IAsyncResult BeginselectVoice(Voice[] arrayOfVoice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("selectVoice", new object[] {
                        arrayOfVoice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array of the finished call.
        /// </summary>
        public VoiceRequestStatus[] EndselectVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Sends a byte array base64-encoded, as set by the DataType on the parameter, and reads no
        /// result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void sendBytes([System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_1) {
            this.Invoke("sendBytes", new object[] {
                        arrayOfbyte_1});
        }
        
        /// <summary>
        /// The Begin form lacks the parameter attribute, but the bytes are still encoded as base64
        /// because the message shape comes from sendBytes.
        /// </summary>
        public System.IAsyncResult BeginsendBytes(byte[] arrayOfbyte_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("sendBytes", new object[] {
                        arrayOfbyte_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the byte upload and rethrows any fault.
        /// </summary>
        public void EndsendBytes(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// ReportEx in, int out. Unlike submitReportToTranscriptionist further down, this call
        /// sends no bytes.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int sendReportToTranscriptionist(ReportEx ReportEx_1) {
            object[] results = this.Invoke("sendReportToTranscriptionist", new object[] {
                        ReportEx_1});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins sendReportToTranscriptionist with ReportEx_1 as the only part.
        /// </summary>
        public System.IAsyncResult BeginsendReportToTranscriptionist(ReportEx ReportEx_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("sendReportToTranscriptionist", new object[] {
                        ReportEx_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished call.
        /// </summary>
        public int EndsendReportToTranscriptionist(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a Report and two strings and reads no result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void signReportWithAuthentication(Report Report_1, string String_2, string String_3) {
            this.Invoke("signReportWithAuthentication", new object[] {
                        Report_1,
                        String_2,
                        String_3});
        }
        
        /// <summary>
        /// Begins the signing call with its three values in declared order.
        /// </summary>
        public System.IAsyncResult BeginsignReportWithAuthentication(Report Report_1, string String_2, string String_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("signReportWithAuthentication", new object[] {
                        Report_1,
                        String_2,
                        String_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the signing call and surfaces errors; nothing is returned.
        /// </summary>
        public void EndsignReportWithAuthentication(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Sends an int, then a base64-encoded byte array, and reads no result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void submitADT(int int_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2) {
            this.Invoke("submitADT", new object[] {
                        int_1,
                        arrayOfbyte_2});
        }
        
        /// <summary>
        /// Begins submitADT. The bytes still go out as base64 because the encoding comes from
        /// submitADT's parameter attribute.
        /// </summary>
        public System.IAsyncResult BeginsubmitADT(int int_1, byte[] arrayOfbyte_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitADT", new object[] {
                        int_1,
                        arrayOfbyte_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for submitADT and rethrows any fault.
        /// </summary>
        public void EndsubmitADT(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Sends a Report, a bool and base64 bytes in slots 0 to 2 and returns an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReport(Report Report_1, bool boolean_2, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_3) {
            object[] results = this.Invoke("submitReport", new object[] {
                        Report_1,
                        boolean_2,
                        arrayOfbyte_3});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins submitReport; the three values keep their order, and the byte array is one part.
        /// </summary>
        public System.IAsyncResult BeginsubmitReport(Report Report_1, bool boolean_2, byte[] arrayOfbyte_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReport", new object[] {
                        Report_1,
                        boolean_2,
                        arrayOfbyte_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished submit.
        /// </summary>
        public int EndsubmitReport(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a ReportEx and base64 bytes and returns an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportCompleteAndSign(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2) {
            object[] results = this.Invoke("submitReportCompleteAndSign", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins submitReportCompleteAndSign with ReportEx_1 in slot 0 and the bytes in slot 1.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportCompleteAndSign(ReportEx ReportEx_1, byte[] arrayOfbyte_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportCompleteAndSign", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the completed call.
        /// </summary>
        public int EndsubmitReportCompleteAndSign(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Same ReportEx-plus-bytes shape and int result as submitReportCompleteAndSign, under a
        /// different operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportCompleteEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2) {
            object[] results = this.Invoke("submitReportCompleteEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins submitReportCompleteEx with its two values in declared order.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportCompleteEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportCompleteEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished call.
        /// </summary>
        public int EndsubmitReportCompleteEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Adds a ScoreCard in slot 2 to the ReportEx-plus-bytes arguments of
        /// submitReportCompleteEx; returns an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportCompleteWithScoreCardEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2, ScoreCard ScoreCard_3) {
            object[] results = this.Invoke("submitReportCompleteWithScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        ScoreCard_3});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins the call with ReportEx, bytes and ScoreCard in that order.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportCompleteWithScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, ScoreCard ScoreCard_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportCompleteWithScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        ScoreCard_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the completed call.
        /// </summary>
        public int EndsubmitReportCompleteWithScoreCardEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Sends a ReportEx, base64 bytes and an int in slots 0 to 2 and returns an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportForReviewEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2, int int_3) {
            object[] results = this.Invoke("submitReportForReviewEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        int_3});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins submitReportForReviewEx with its three values in declared order.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportForReviewEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, int int_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportForReviewEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        int_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished call.
        /// </summary>
        public int EndsubmitReportForReviewEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Adds a ScoreCard in slot 3 to the arguments of submitReportForReviewEx; returns an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportForReviewWithScoreCardEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2, int int_3, ScoreCard ScoreCard_4) {
            object[] results = this.Invoke("submitReportForReviewWithScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        int_3,
                        ScoreCard_4});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins the call; the ScoreCard follows the int, as in the blocking form.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportForReviewWithScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, int int_3, ScoreCard ScoreCard_4, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportForReviewWithScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        int_3,
                        ScoreCard_4}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the completed call.
        /// </summary>
        public int EndsubmitReportForReviewWithScoreCardEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Same three arguments as submitReportForReviewEx, with no ScoreCard, under its own
        /// operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportForReviewWithoutScoreCardEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2, int int_3) {
            object[] results = this.Invoke("submitReportForReviewWithoutScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        int_3});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins the call with ReportEx, bytes and int in slots 0 to 2.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportForReviewWithoutScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, int int_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportForReviewWithoutScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        int_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished call.
        /// </summary>
        public int EndsubmitReportForReviewWithoutScoreCardEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// ReportEx plus base64 bytes, int result; the casing of the operation name must match this
        /// method's name exactly.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportInCompleteEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2) {
            object[] results = this.Invoke("submitReportInCompleteEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins submitReportInCompleteEx with its two values.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportInCompleteEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportInCompleteEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the completed call.
        /// </summary>
        public int EndsubmitReportInCompleteEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Adds a ScoreCard in slot 2 to submitReportInCompleteEx's arguments; returns an int.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportInCompleteWithScoreCardEx(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2, ScoreCard ScoreCard_3) {
            object[] results = this.Invoke("submitReportInCompleteWithScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        ScoreCard_3});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins the call with ReportEx, bytes and ScoreCard in order.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportInCompleteWithScoreCardEx(ReportEx ReportEx_1, byte[] arrayOfbyte_2, ScoreCard ScoreCard_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportInCompleteWithScoreCardEx", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2,
                        ScoreCard_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished call.
        /// </summary>
        public int EndsubmitReportInCompleteWithScoreCardEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// ReportEx plus base64 bytes, int result; unlike sendReportToTranscriptionist, this call
        /// carries a byte payload.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int submitReportToTranscriptionist(ReportEx ReportEx_1, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_2) {
            object[] results = this.Invoke("submitReportToTranscriptionist", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins submitReportToTranscriptionist with ReportEx_1 and the bytes.
        /// </summary>
        public System.IAsyncResult BeginsubmitReportToTranscriptionist(ReportEx ReportEx_1, byte[] arrayOfbyte_2, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitReportToTranscriptionist", new object[] {
                        ReportEx_1,
                        arrayOfbyte_2}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the completed call.
        /// </summary>
        public int EndsubmitReportToTranscriptionist(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Seven positional arguments: base64 bytes, a string, a VoiceWorktype, a Physician and
        /// three more strings. Returns a Voice.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice submitVoice([System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_1, string String_2, VoiceWorktype VoiceWorktype_3, Physician Physician_4, string String_5, string String_6, string String_7) {
            object[] results = this.Invoke("submitVoice", new object[] {
                        arrayOfbyte_1,
                        String_2,
                        VoiceWorktype_3,
                        Physician_4,
                        String_5,
                        String_6,
                        String_7});
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// The seven values must keep the same order as submitVoice's parameters, because slot
        /// index decides which part each fills.
        /// </summary>
        public System.IAsyncResult BeginsubmitVoice(byte[] arrayOfbyte_1, string String_2, VoiceWorktype VoiceWorktype_3, Physician Physician_4, string String_5, string String_6, string String_7, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitVoice", new object[] {
                        arrayOfbyte_1,
                        String_2,
                        VoiceWorktype_3,
                        Physician_4,
                        String_5,
                        String_6,
                        String_7}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice of the finished submit.
        /// </summary>
        public Voice EndsubmitVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Like submitVoice with two more strings, giving nine positional parts; returns a Voice.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice submitVoice2([System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_1, string String_2, VoiceWorktype VoiceWorktype_3, Physician Physician_4, string String_5, string String_6, string String_7, string String_8, string String_9) {
            object[] results = this.Invoke("submitVoice2", new object[] {
                        arrayOfbyte_1,
                        String_2,
                        VoiceWorktype_3,
                        Physician_4,
                        String_5,
                        String_6,
                        String_7,
                        String_8,
                        String_9});
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Begins submitVoice2. The nine values fill slots 0 to 8 in declared order.
        /// </summary>
        public System.IAsyncResult BeginsubmitVoice2(byte[] arrayOfbyte_1, string String_2, VoiceWorktype VoiceWorktype_3, Physician Physician_4, string String_5, string String_6, string String_7, string String_8, string String_9, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitVoice2", new object[] {
                        arrayOfbyte_1,
                        String_2,
                        VoiceWorktype_3,
                        Physician_4,
                        String_5,
                        String_6,
                        String_7,
                        String_8,
                        String_9}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice of the completed call.
        /// </summary>
        public Voice EndsubmitVoice2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Ten positional parts, submitVoice2's arguments plus one more string at the end; returns
        /// a Voice.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice submitVoicefromSpeech([System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_1, string String_2, VoiceWorktype VoiceWorktype_3, Physician Physician_4, string String_5, string String_6, string String_7, string String_8, string String_9, string String_10) {
            object[] results = this.Invoke("submitVoicefromSpeech", new object[] {
                        arrayOfbyte_1,
                        String_2,
                        VoiceWorktype_3,
                        Physician_4,
                        String_5,
                        String_6,
                        String_7,
                        String_8,
                        String_9,
                        String_10});
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Begins the call with all ten values in declared order.
        /// </summary>
        public System.IAsyncResult BeginsubmitVoicefromSpeech(byte[] arrayOfbyte_1, string String_2, VoiceWorktype VoiceWorktype_3, Physician Physician_4, string String_5, string String_6, string String_7, string String_8, string String_9, string String_10, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("submitVoicefromSpeech", new object[] {
                        arrayOfbyte_1,
                        String_2,
                        VoiceWorktype_3,
                        Physician_4,
                        String_5,
                        String_6,
                        String_7,
                        String_8,
                        String_9,
                        String_10}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice of the finished call.
        /// </summary>
        public Voice EndsubmitVoicefromSpeech(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Voice array in, VoiceRequestStatus array out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] suspendVoice(Voice[] arrayOfVoice_1) {
            object[] results = this.Invoke("suspendVoice", new object[] {
                        arrayOfVoice_1});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins suspendVoice with the Voice array as one part.
        /// </summary>
        public System.IAsyncResult BeginsuspendVoice(Voice[] arrayOfVoice_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("suspendVoice", new object[] {
                        arrayOfVoice_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array of the completed call.
        /// </summary>
        public VoiceRequestStatus[] EndsuspendVoice(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Sends nineteen objects of many message types and reads no result. ReportWorktype appears
        /// twice, as ReportWorktype_2 and ReportWorktype_9, and the different parameter names keep
        /// them as distinct parts.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void testMethod(Bookmark Bookmark_1, ReportWorktype ReportWorktype_2, PatientSearchCriteria PatientSearchCriteria_3, PhysicianSearchCriteria PhysicianSearchCriteria_4, ReportHistory ReportHistory_5, ReportIterator ReportIterator_6, ReportNote ReportNote_7, ReportSearchCriteria ReportSearchCriteria_8, ReportWorktype ReportWorktype_9, ReportWorktypeSearchCriteria ReportWorktypeSearchCriteria_10, RequestStatus RequestStatus_11, TransAccount TransAccount_12, UserRelationships UserRelationships_13, VoiceHistoryEntry VoiceHistoryEntry_14, VoiceNote VoiceNote_15, VoiceRequestStatus VoiceRequestStatus_16, VoiceSearchCriteria VoiceSearchCriteria_17, VoiceStatistics VoiceStatistics_18, VoiceWorktype VoiceWorktype_19) {
            this.Invoke("testMethod", new object[] {
                        Bookmark_1,
                        ReportWorktype_2,
                        PatientSearchCriteria_3,
                        PhysicianSearchCriteria_4,
                        ReportHistory_5,
                        ReportIterator_6,
                        ReportNote_7,
                        ReportSearchCriteria_8,
                        ReportWorktype_9,
                        ReportWorktypeSearchCriteria_10,
                        RequestStatus_11,
                        TransAccount_12,
                        UserRelationships_13,
                        VoiceHistoryEntry_14,
                        VoiceNote_15,
                        VoiceRequestStatus_16,
                        VoiceSearchCriteria_17,
                        VoiceStatistics_18,
                        VoiceWorktype_19});
        }
        
        /// <summary>
        /// Begins testMethod with all nineteen values in declared order. A shift by one slot would
        /// send each value as its neighbour's part.
        /// </summary>
        public System.IAsyncResult BegintestMethod(Bookmark Bookmark_1, ReportWorktype ReportWorktype_2, PatientSearchCriteria PatientSearchCriteria_3, PhysicianSearchCriteria PhysicianSearchCriteria_4, ReportHistory ReportHistory_5, ReportIterator ReportIterator_6, ReportNote ReportNote_7, ReportSearchCriteria ReportSearchCriteria_8, ReportWorktype ReportWorktype_9, ReportWorktypeSearchCriteria ReportWorktypeSearchCriteria_10, RequestStatus RequestStatus_11, TransAccount TransAccount_12, UserRelationships UserRelationships_13, VoiceHistoryEntry VoiceHistoryEntry_14, VoiceNote VoiceNote_15, VoiceRequestStatus VoiceRequestStatus_16, VoiceSearchCriteria VoiceSearchCriteria_17, VoiceStatistics VoiceStatistics_18, VoiceWorktype VoiceWorktype_19, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("testMethod", new object[] {
                        Bookmark_1,
                        ReportWorktype_2,
                        PatientSearchCriteria_3,
                        PhysicianSearchCriteria_4,
                        ReportHistory_5,
                        ReportIterator_6,
                        ReportNote_7,
                        ReportSearchCriteria_8,
                        ReportWorktype_9,
                        ReportWorktypeSearchCriteria_10,
                        RequestStatus_11,
                        TransAccount_12,
                        UserRelationships_13,
                        VoiceHistoryEntry_14,
                        VoiceNote_15,
                        VoiceRequestStatus_16,
                        VoiceSearchCriteria_17,
                        VoiceStatistics_18,
                        VoiceWorktype_19}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for testMethod and rethrows any fault.
        /// </summary>
        public void EndtestMethod(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// ReportSearchCriteria in, Report[] out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Report[] tt2SearchReports(ReportSearchCriteria ReportSearchCriteria_1) {
            object[] results = this.Invoke("tt2SearchReports", new object[] {
                        ReportSearchCriteria_1});
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Begins tt2SearchReports with its criteria object.
        /// </summary>
        public System.IAsyncResult Begintt2SearchReports(ReportSearchCriteria ReportSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("tt2SearchReports", new object[] {
                        ReportSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Report array of the finished search.
        /// </summary>
        public Report[] Endtt2SearchReports(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Report[])(results[0]));
        }
        
        /// <summary>
        /// Same criteria input as tt2SearchReports, but the reply is read as ReportEx[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public ReportEx[] tt2SearchReportsEx(ReportSearchCriteria ReportSearchCriteria_1) {
            object[] results = this.Invoke("tt2SearchReportsEx", new object[] {
                        ReportSearchCriteria_1});
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Begins tt2SearchReportsEx with the criteria in slot 0.
        /// </summary>
        public System.IAsyncResult Begintt2SearchReportsEx(ReportSearchCriteria ReportSearchCriteria_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("tt2SearchReportsEx", new object[] {
                        ReportSearchCriteria_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ReportEx array of the completed call.
        /// </summary>
        public ReportEx[] Endtt2SearchReportsEx(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReportEx[])(results[0]));
        }
        
        /// <summary>
        /// Sends an Account and returns an int instead of the updated Account, unlike
        /// createAccount.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public int updateAccount(Account Account_1) {
            object[] results = this.Invoke("updateAccount", new object[] {
                        Account_1});
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Begins updateAccount with Account_1 as the only part.
        /// </summary>
        public System.IAsyncResult BeginupdateAccount(Account Account_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("updateAccount", new object[] {
                        Account_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int of the finished update.
        /// </summary>
        public int EndupdateAccount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Order in, Order out; the returned Order is a new object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Order updateOrder(Order Order_1) {
            object[] results = this.Invoke("updateOrder", new object[] {
                        Order_1});
            return ((Order)(results[0]));
        }
        
        /// <summary>
        /// Begins updateOrder with Order_1 in slot 0.
        /// </summary>
        public System.IAsyncResult BeginupdateOrder(Order Order_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("updateOrder", new object[] {
                        Order_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Order of the completed update.
        /// </summary>
        public Order EndupdateOrder(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Order)(results[0]));
        }
        
        /// <summary>
        /// Patient in, Patient out; the returned Patient is separate from Patient_1.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Patient updatePatient(Patient Patient_1) {
            object[] results = this.Invoke("updatePatient", new object[] {
                        Patient_1});
            return ((Patient)(results[0]));
        }
        
        /// <summary>
        /// Begins updatePatient with its single argument.
        /// </summary>
        public System.IAsyncResult BeginupdatePatient(Patient Patient_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("updatePatient", new object[] {
                        Patient_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Patient of the finished update.
        /// </summary>
        public Patient EndupdatePatient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Patient)(results[0]));
        }
        
        /// <summary>
        /// Sends two strings, then base64 bytes, and returns a Voice.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public Voice updateVoiceFile(string String_1, string String_2, [System.Xml.Serialization.SoapElementAttribute(DataType="base64Binary")] byte[] arrayOfbyte_3) {
            object[] results = this.Invoke("updateVoiceFile", new object[] {
                        String_1,
                        String_2,
                        arrayOfbyte_3});
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Begins updateVoiceFile. The bytes are still base64-encoded by the blocking method's
        /// parameter attribute.
        /// </summary>
        public System.IAsyncResult BeginupdateVoiceFile(string String_1, string String_2, byte[] arrayOfbyte_3, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("updateVoiceFile", new object[] {
                        String_1,
                        String_2,
                        arrayOfbyte_3}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the Voice of the completed call.
        /// </summary>
        public Voice EndupdateVoiceFile(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((Voice)(results[0]));
        }
        
        /// <summary>
        /// Sends a Voice array plus four strings in slots 0 to 4 and returns VoiceRequestStatus[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public VoiceRequestStatus[] updateVoices(Voice[] arrayOfVoice_1, string String_2, string String_3, string String_4, string String_5) {
            object[] results = this.Invoke("updateVoices", new object[] {
                        arrayOfVoice_1,
                        String_2,
                        String_3,
                        String_4,
                        String_5});
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Begins updateVoices with the array and the strings in declared order.
        /// </summary>
        public System.IAsyncResult BeginupdateVoices(Voice[] arrayOfVoice_1, string String_2, string String_3, string String_4, string String_5, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("updateVoices", new object[] {
                        arrayOfVoice_1,
                        String_2,
                        String_3,
                        String_4,
                        String_5}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the VoiceRequestStatus array of the finished call.
        /// </summary>
        public VoiceRequestStatus[] EndupdateVoices(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((VoiceRequestStatus[])(results[0]));
        }
        
        /// <summary>
        /// Sends one int and reads no result. The blocking form holds the calling thread until the
        /// reply arrives or the proxy's Timeout ends the call.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace="http://com.test/wsdl/TranscriptionEndpoint", ResponseNamespace="http://com.test/wsdl/TranscriptionEndpoint")]
        public void wait(int int_1) {
            this.Invoke("wait", new object[] {
                        int_1});
        }
        
        /// <summary>
        /// Begins wait without blocking the caller.
        /// </summary>
        public System.IAsyncResult Beginwait(int int_1, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("wait", new object[] {
                        int_1}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the wait call completes and rethrows any fault.
        /// </summary>
        public void Endwait(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
    }
}
