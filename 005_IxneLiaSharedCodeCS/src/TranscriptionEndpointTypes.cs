/*
 * Declares the data types exchanged with a SOAP transcription endpoint using SOAP-encoded XML
 * serialization. Each SoapType attribute gives the encoded type name and namespace that
 * XmlSerializer applies when its mapping is built through SoapReflectionImporter. The types carry
 * data only, as public fields with no logic. Reports nest orders, patients, physicians, voices and
 * history; the SearchCriteria types hold query filters; ReportIterator and ResultsetHolder carry
 * groups of results. SoapInclude on Report and on list lets ReportEx and vector appear where the
 * base type is declared. Dates and several counts travel as strings, so nothing here parses or
 * checks them.
 */
using System.Xml.Serialization;

/// <summary>
/// Adds QA, scorecard, priority and speech-recognition members to Report. Because Report names this
/// type in SoapInclude, a ReportEx can be sent or received wherever a Report field or array element
/// is declared, such as ReportIterator.reports or ReportHistory.reports.
/// </summary>
[SoapType("ReportEx", "http://com.test/types/TranscriptionEndpoint")]
public class ReportEx : Report
{
    public string MTScoreCardNotes;
    public int QATypeIndicator;
    /// <summary>
    /// Holds orders besides the single inherited Report.order field; each element uses the full
    /// Order contract.
    /// </summary>
    public Order[] additionalOrders;
    public QAReviewer currentQAReviewer;
    public int interceptCount;
    public string origWordDocFileName;
    public QAReviewer originalQAReviewer;
    public string releaseMT;
    public string reportCompletionDate;
    public int reportPriority;
    public int scorecardStatus;
    public Physician signing;
    public int speechRecognizationIndicator;
    public int srFlag;
}

/// <summary>
/// Links one patient to two physicians, ordering and scheduled. It is nested in Report.order and in
/// the additionalOrders arrays. isAdditionalOrder is a bool, while isAutoOrder, isDeleted and
/// resultStatus are ints, so their values pass through as plain numbers.
/// </summary>
[SoapType("Order", "http://com.test/types/TranscriptionEndpoint")]
public class Order
{
    public string accountNumber;
    public string admitDate;
    public string assignedBed;
    public string assignedBuilding;
    public string assignedFloor;
    public string assignedLocDesc;
    public string assignedPoc;
    public string assignedRoom;
    public string creationDate;
    public string dateOfService;
    public string description;
    public string dischargeDate;
    public string encounterId;
    public string enteredBy;
    public string enteringOrganization;
    public string entryLocation;
    public string id;
    public bool isAdditionalOrder;
    public int isAutoOrder;
    public int isDeleted;
    public string telsarixGlobalOrderId;
    public Physician orderingPhysician;
    public Patient patient;
    public string reason;
    public int resultStatus;
    public Physician scheduledPhysician;
    public string tag;
    public string transAccount;
    public string transId;
}

/// <summary>
/// Serves as the shared physician contract for dictating, signing, ordering, scheduled, routing and
/// search fields. physicianType is a plain int, so any code value passes through unchecked.
/// </summary>
[SoapType("Physician", "http://com.test/types/TranscriptionEndpoint")]
public class Physician
{
    public string city;
    public bool faxEnabled;
    public string faxNumber;
    public string firstName;
    public string id;
    public string lastName;
    public string middleName;
    public string pager;
    public string phone;
    public string physicianRole;
    public int physicianType;
    public string state;
    public string title;
    public string transAccount;
    public string zip;
}

/// <summary>
/// Declares no members. Its SoapInclude lets the serializer accept a vector wherever a list is
/// declared. Both list and vector use a namespace separate from the one the other types share.
/// </summary>
[SoapType("list", "http://java.sun.com/jax-rpc-ri/internal")]
[SoapInclude(typeof(vector))]
public class list
{
}

/// <summary>
/// Has no members of its own, so only its type is mapped. AccountSearchCriteria uses it for
/// organizationIds and roleIds.
/// </summary>
[SoapType("vector", "http://java.sun.com/jax-rpc-ri/internal")]
public class vector : list
{
}

/// <summary>
/// Groups voice figures under one dictating physician, account and voice worktype. Counts, minutes,
/// turnaround time and dates are strings and are kept as received.
/// </summary>
[SoapType("VoiceStatistics", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceStatistics
{
    public Physician dictating;
    public string newestVoiceDate;
    public string numberOfCompleted;
    public string oldestVoiceDate;
    public string totalMinutes;
    public TransAccount transAccount;
    public string turnAroundTime;
    public VoiceWorktype voiceWorktype;
}

/// <summary>
/// Identifies the account by an int id, while most other types refer to an account through a
/// transAccount string. The interception and scoring flags are ints rather than bools.
/// </summary>
[SoapType("TransAccount", "http://com.test/types/TranscriptionEndpoint")]
public class TransAccount
{
    public string canReAssign;
    public string description;
    public int id;
    public int isInterceptionEnabled;
    public int isScoringEnabled;
    public string name;
    public Organization owningOrganization;
    public int permissionType;
    public TransAccountSetting[] transAccountSettings;
}

[SoapType("Organization", "http://com.test/types/TranscriptionEndpoint")]
public class Organization
{
    public string description;
    public string id;
    public string name;
}

/// <summary>
/// Stores a setting as a free-form name and value string pair; finding a setting by name is left to
/// whoever reads transAccountSettings.
/// </summary>
[SoapType("TransAccountSetting", "http://com.test/types/TranscriptionEndpoint")]
public class TransAccountSetting
{
    public string name;
    public string settingValue;
}

/// <summary>
/// Keeps its thresholds as strings but its completed count as an int, and refers to its account by
/// string.
/// </summary>
[SoapType("VoiceWorktype", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceWorktype
{
    public string description;
    public string id;
    public string thresholdWarning;
    public string thresholdWatch;
    public int totalCompleted;
    public string transAccount;
}

/// <summary>
/// Pairs a reports array with int position and count fields. Elements may arrive as ReportEx
/// through Report's SoapInclude.
/// </summary>
[SoapType("ReportIterator", "http://com.test/types/TranscriptionEndpoint")]
public class ReportIterator
{
    public int availableRecordCount;
    public int currentRecord;
    public int maxRecords;
    public Report[] reports;
}

/// <summary>
/// Serves as the main report contract. It nests the dictating physician, order, patient, both
/// transcriptionists, history, notes, worktype, routing slips and voice. The searchBegin, searchEnd
/// and search int members sit on the same type as the report data. ReportSearchCriteria carries a
/// Report in its searchReport field.
/// </summary>
[SoapType("Report", "http://com.test/types/TranscriptionEndpoint")]
[SoapInclude(typeof(ReportEx))]
public class Report
{
    public Physician dictating;
    public string displayId;
    public string documentType;
    public bool downloaded;
    public string firstReportInTrans;
    public string globalTelsarixReportId;
    public string globalTelsarixTransId;
    public string id;
    public string lastModifiedDate;
    public string lastNoteDate;
    public Order order;
    public Transcriptionist originalTranscriptionist;
    public Patient patient;
    public string reportCreationDate;
    /// <summary>
    /// ReportHistory holds its own Report array, so reports can nest inside other reports.
    /// </summary>
    public ReportHistory reportHistory;
    public ReportNote[] reportNotes;
    public ReportWorktype reportWorktype;
    public RoutingSlip[] routingSlips;
    public string searchBeginCreationDate;
    public string searchBeginDateOfService;
    public string searchBeginLastModifiedDate;
    public string searchEndCreationDate;
    public string searchEndDateOfService;
    public string searchEndLastModifiedDate;
    public int searchIncomplete;
    public int searchRejected;
    public int searchSigned;
    public int searchUnsigned;
    public string signDate;
    public string signoffPhysicianId;
    public string status;
    public string tag;
    public string templateName;
    public string transAccount;
    public string transId;
    public string transThreadCurrentReportId;
    public Transcriptionist transcriptionist;
    public Voice voice;
    public string voiceId;
}

/// <summary>
/// MTRate is a double, unlike the string rates and counts elsewhere.
/// </summary>
[SoapType("Transcriptionist", "http://com.test/types/TranscriptionEndpoint")]
public class Transcriptionist
{
    public double MTRate;
    public string firstName;
    public string id;
    public string lastName;
    public string middleName;
    public string transAccount;
}

/// <summary>
/// Keeps every identity, demographic and address value as a string, dob included, plus three free
/// custom fields. Orders and reports embed it, and ReportSearchCriteria takes an array of it as a
/// filter.
/// </summary>
[SoapType("Patient", "http://com.test/types/TranscriptionEndpoint")]
public class Patient
{
    public string address1;
    public string address2;
    public string city;
    public string custom1;
    public string custom2;
    public string custom3;
    public string dob;
    public string externalId;
    public string firstName;
    public string gender;
    public string lastName;
    public string telsarixGlobalPatientId;
    public string middleName;
    public string mothersId;
    public string mothersMaidenName;
    public string mrn;
    public string nationality;
    public string religion;
    public string ssn;
    public string state;
    public string transAccount;
    public string zip;
}

/// <summary>
/// Collects audit entries, fax entries and a further Report array for one report.
/// </summary>
[SoapType("ReportHistory", "http://com.test/types/TranscriptionEndpoint")]
public class ReportHistory
{
    public AuditEntry[] auditEntries;
    public FaxEntry[] faxEntries;
    public Report[] reports;
}

[SoapType("AuditEntry", "http://com.test/types/TranscriptionEndpoint")]
public class AuditEntry
{
    public string action;
    public string creationDateTime;
    public string principal;
    public string resourceId;
}

/// <summary>
/// Keeps the fax status and time as strings, exactly as the endpoint sends them.
/// </summary>
[SoapType("FaxEntry", "http://com.test/types/TranscriptionEndpoint")]
public class FaxEntry
{
    public string creationDateTime;
    public string faxNumber;
    public string recipient;
    public string transmissionStatus;
}

[SoapType("ReportNote", "http://com.test/types/TranscriptionEndpoint")]
public class ReportNote
{
    public string creationDate;
    public string id;
    public string note;
    public string principal;
}

[SoapType("ReportWorktype", "http://com.test/types/TranscriptionEndpoint")]
public class ReportWorktype
{
    public string description;
    public string telsarixGlobalId;
    public string name;
    public string transAccount;
}

/// <summary>
/// Carries its own physicianType beside the one inside the nested Physician, so the two values can
/// differ.
/// </summary>
[SoapType("RoutingSlip", "http://com.test/types/TranscriptionEndpoint")]
public class RoutingSlip
{
    public Physician physician;
    public int physicianType;
    public string transAccount;
}

/// <summary>
/// Describes one voice job, with its dictating physician, transcriptionist, worktype, history
/// entries and notes. status, validCode and voiceFileStatus are ints; duration, filesize and
/// priority are strings. The audio bytes themselves are not in this type; VoiceFile carries them.
/// </summary>
[SoapType("Voice", "http://com.test/types/TranscriptionEndpoint")]
public class Voice
{
    public bool archived;
    public string checksum;
    public string creationDate;
    public string customField1;
    public string customField2;
    public string customField3;
    public Physician dictatingPhysician;
    public string duration;
    public string endDate;
    public string error;
    public string extCreationDate;
    public string extJobId;
    public string extSystem;
    public string filename;
    public string filesize;
    public string filetype;
    public bool incompleted;
    public string installId;
    public string lastModifiedDate;
    public string lastRevokedDate;
    public string mrn;
    public int noteCount;
    public string priority;
    public string sourceDevice;
    public string startDate;
    public int status;
    public string transAccount;
    public string transId;
    public Transcriptionist transcriptionist;
    public int validCode;
    public int voiceFileStatus;
    public VoiceHistoryEntry[] voiceHistory;
    public string voiceId;
    public VoiceNote[] voiceNote;
    public VoiceWorktype worktype;
}

[SoapType("VoiceHistoryEntry", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceHistoryEntry
{
    public string action;
    public string creationDate;
    public int id;
    public string principal;
}

/// <summary>
/// voiceId is an int here, while Voice.voiceId is a string. Matching a note to its voice therefore
/// needs a conversion.
/// </summary>
[SoapType("VoiceNote", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceNote
{
    public string creationDate;
    public string enteredBy;
    public int enteredById;
    public string noteText;
    public int voiceId;
}

[SoapType("Bookmark", "http://com.test/types/TranscriptionEndpoint")]
public class Bookmark
{
    public string name;
    public bool valid;
    public string value;
}

/// <summary>
/// None of these types defines a Specified companion member, so XmlSerializer always writes
/// value-type fields. Every bool filter here is therefore sent as false and maxRows as 0 unless the
/// caller sets them.
/// </summary>
[SoapType("VoiceSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceSearchCriteria
{
    public string externalCreationDateFrom;
    public string externalCreationDateTo;
    public string externalVoiceId;
    public bool findIncompletedJobs;
    public bool findJobsWithNotes;
    public int maxRows;
    public string mrn;
    public string physicianLastName;
    public string receivedDateFrom;
    public string receivedDateTo;
    public bool searchAvailable;
    public bool searchCompleted;
    public bool searchHighPriority;
    public bool searchInProgress;
    public bool searchNormalPriority;
    public bool searchReserved;
    public bool searchSuspended;
    public string transAccount;
    public string transcriptionId;
    public string transcriptionistLastName;
    public string voiceId;
    public string voiceWorktype;
}

/// <summary>
/// Its global id field is spelled with underscores, unlike the camel-case field on ReportWorktype.
/// Element names follow field names, so the two are written under different names.
/// </summary>
[SoapType("ReportWorktypeSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class ReportWorktypeSearchCriteria
{
    public string description;
    public string telsarix_global_id;
    public string name;
    public string[] transAccounts;
}

/// <summary>
/// contents is an object array, so each element carries its own encoded type. Readers must check
/// each element's runtime type before casting it.
/// </summary>
[SoapType("ResultsetHolder", "http://com.test/types/TranscriptionEndpoint")]
public class ResultsetHolder
{
    public int chunkSize;
    public object[] contents;
    public int currentRecord;
    public int totalRecords;
}

/// <summary>
/// Mixes string status filters, bool category switches, arrays of physicians, patients, reviewers,
/// transcriptionists and worktypes, and the sample objects searchReport, searchReportEx and
/// searchVoice. startRecord is a string while maxRecords is an int.
/// </summary>
[SoapType("ReportSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class ReportSearchCriteria
{
    public string creationDateFrom;
    public string creationDateTo;
    public string dateOfServiceFrom;
    public string dateOfServiceTo;
    public string draftSearchStatus;
    public string globalReportId;
    public string globalTransId;
    public string incompleteSearchStatus;
    public string lastModifiedDateFrom;
    public string lastModifiedDateTo;
    public int maxRecords;
    public string rejectedSearchStatus;
    public string reportId;
    public string reviewSearchStatus;
    public string reviewedSearchStatus;
    public string reviewingSearchStatus;
    public string[] searchAccounts;
    public string searchAction;
    public bool searchClinicalReports;
    public bool searchDictatingReports;
    public Physician[] searchDictatings;
    public string searchHours;
    public bool searchMRReports;
    public Patient[] searchPatients;
    public QAReviewer[] searchQAReviewers;
    public int searchQATypeIndicator;
    public bool searchReferringReports;
    public Physician[] searchReferrings;
    public string searchReleaseMt;
    public Report searchReport;
    /// <summary>
    /// Kept separate from searchReport even though ReportEx derives from Report. Both fields are
    /// written independently.
    /// </summary>
    public ReportEx searchReportEx;
    public ReportWorktype[] searchReportWorktypes;
    public string searchStartAtReportId;
    public bool searchTranscriptionistReports;
    public Transcriptionist[] searchTranscriptionists;
    public Voice searchVoice;
    public string secondSignedSearchStatus;
    public string signedSearchStatus;
    public string startRecord;
    public string tag;
    public string transId;
    public string unsignedSearchStatus;
}

[SoapType("QAReviewer", "http://com.test/types/TranscriptionEndpoint")]
public class QAReviewer
{
    public double QARate;
    public string firstName;
    public string id;
    public string lastName;
    public string middleName;
}

/// <summary>
/// ALLPHYSICIANS, DICTATINGPHYSICIANS and REFERRINGPHYSICIANS are ordinary instance fields, not
/// constants. They are sent with every request at whatever value the caller stores, 0 by default.
/// </summary>
[SoapType("PhysicianSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class PhysicianSearchCriteria
{
    public int ALLPHYSICIANS;
    public int DICTATINGPHYSICIANS;
    public int REFERRINGPHYSICIANS;
    public bool byIdOnly;
    public string firstName;
    public string id;
    public string lastName;
    public int maxRows;
    public string middleName;
    public int physicianType;
    public string[] transAccounts;
}

/// <summary>
/// startIndex and maxRows are ints and are always sent; exactIDMatch is always sent as well.
/// </summary>
[SoapType("PatientSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class PatientSearchCriteria
{
    public string dob;
    public bool exactIDMatch;
    public string firstName;
    public string lastName;
    public int maxRows;
    public string middleName;
    public string mrn;
    public string ssn;
    public int startIndex;
    public string[] transAccounts;
}

/// <summary>
/// Unlike OrderSearchCriteria, this type filters with an int orderStatus, patient names and a
/// physician id string instead of string status flags and a Physician object.
/// </summary>
[SoapType("OrderSearchCriteriaEx", "http://com.test/types/TranscriptionEndpoint")]
public class OrderSearchCriteriaEx
{
    public string createdDateFrom;
    public string createdDateTo;
    public string dateOfServiceFrom;
    public string dateOfServiceTo;
    public bool includeAttachedOrders;
    public int maxRows;
    public int orderStatus;
    public string patientFirstName;
    public string patientLastName;
    public string patientMrn;
    public string physicianId;
    public string transAccount;
}

[SoapType("OrderSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class OrderSearchCriteria
{
    public string activeStatus;
    public string createdDateFrom;
    public string createdDateTo;
    public string dateOfServiceFrom;
    public string dateOfServiceTo;
    public string deletedStatus;
    public string hasReportStatus;
    public bool includeAttachedOrders;
    public int maxRows;
    public string openOrderStatus;
    public string patientMrn;
    public Physician scheduledPhysician;
    public string skipDefaultFilter;
    public string transAccount;
}

/// <summary>
/// None of these exception types derives from System.Exception. They carry fault text as data only
/// and cannot be thrown as they are.
/// </summary>
[SoapType("ChainedException", "http://com.test/types/TranscriptionEndpoint")]
public class ChainedException
{
    public string message;
}

[SoapType("ServiceStateException", "http://com.test/types/TranscriptionEndpoint")]
public class ServiceStateException
{
    public string message;
}

/// <summary>
/// Adds an int code and two description strings beside the message.
/// </summary>
[SoapType("CodedException", "http://com.test/types/TranscriptionEndpoint")]
public class CodedException
{
    public int code;
    public string description;
    public string shortDescription;
    public string message;
}

/// <summary>
/// Both id lists are typed as the member-less vector, so the serializer maps no entries inside
/// them.
/// </summary>
[SoapType("AccountSearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class AccountSearchCriteria
{
    public string firstName;
    public string lastName;
    public int maxRows;
    public string middleName;
    public vector organizationIds;
    public vector roleIds;
    public bool searchByName;
}

/// <summary>
/// Does not derive from Order, so it is a separate type to the serializer. It repeats most Order
/// members, but not reason, isAutoOrder or isDeleted. It adds signing, transcription,
/// reconciliation, worktype and request and response fields, with voice as a string.
/// </summary>
[SoapType("OrderEx", "http://com.test/types/TranscriptionEndpoint")]
public class OrderEx
{
    public string accountNumber;
    public string admitDate;
    public string assignedBed;
    public string assignedBuilding;
    public string assignedFloor;
    public string assignedLocDesc;
    public string assignedPoc;
    public string assignedRoom;
    public string creationDate;
    public string dateOfService;
    public string dateSigned;
    public string dateofTranscription;
    public string description;
    public string dischargeDate;
    public string encounterId;
    public string enteredBy;
    public string enteringOrganization;
    public string entryLocation;
    public string id;
    public bool isAdditionalOrder;
    public string telsarixGlobalOrderId;
    public Physician orderingPhysician;
    public Patient patient;
    public string physicianFirstName;
    public string physicianLastName;
    public string reconciliationStatus;
    public string reportWorkType;
    public string requestAction;
    public string responseStatus;
    public int resultStatus;
    public Physician scheduledPhysician;
    public string tag;
    public string transAccount;
    public string transId;
    public string voice;
}

[SoapType("VoiceFile", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceFile
{
    /// <summary>
    /// base64Binary makes the serializer write the byte array as base64 text rather than as an
    /// encoded array of numbers.
    /// </summary>
    [SoapElement(DataType = "base64Binary")]
    public byte[] file;
    public string fileExtension;
}

[SoapType("UserRelationship", "http://com.test/types/TranscriptionEndpoint")]
public class UserRelationship
{
    public Organization[] organizations;
    public TransAccount[] transAccounts;
    public VoiceWorktype[] voiceWorktypes;
}

/// <summary>
/// Holds one UserRelationship per named field, plus a hash string and an array of intercept
/// details. Each UserRelationship groups organizations, accounts and voice worktypes.
/// </summary>
[SoapType("UserRelationships", "http://com.test/types/TranscriptionEndpoint")]
public class UserRelationships
{
    public UserRelationship QAManagementUR;
    public UserRelationship QAReviewerUR;
    public UserRelationship accountTrackerUR;
    public UserRelationship allRolesUR;
    public UserRelationship clinicalManagementUR;
    public UserRelationship clinicalUR;
    public UserRelationship dictatingUR;
    public UserRelationship doclibAdminUR;
    public UserRelationship doclibUserUR;
    public UserRelationship faxTrackerUR;
    public string hash;
    public UserRelationship implementationUR;
    public UserRelationship incompleteViewUR;
    public Intercept[] interceptionDetails;
    public UserRelationship interfaceAdminUR;
    public UserRelationship interfaceTransmissionUR;
    public UserRelationship interfaceUserUR;
    public UserRelationship medicalRecordManagerUR;
    public UserRelationship organizationAdminUR;
    public UserRelationship organizationMemberUR;
    public UserRelationship referringUR;
    public UserRelationship reportEditorUR;
    public UserRelationship showHdrFtrUR;
    public UserRelationship showLines65BodyUR;
    public UserRelationship showLines65UR;
    public UserRelationship showLinesGrossUR;
    public UserRelationship supportManagerUR;
    public UserRelationship supportTechUR;
    public UserRelationship traineeUR;
    public UserRelationship transAccountingUR;
    public UserRelationship transcriptionManagerUR;
    public UserRelationship transcriptionistUR;
}

/// <summary>
/// Mixes a nested dictating Physician with a separate int dictatingPhysicianID; nothing here keeps
/// the two consistent.
/// </summary>
[SoapType("Intercept", "http://com.test/types/TranscriptionEndpoint")]
public class Intercept
{
    public int currentInterceptCount;
    public Physician dictating;
    public int dictatingPhysicianID;
    public int interceptNo;
    public int interceptThreshold;
    public string transAccount;
    public Transcriptionist transcriptionist;
}

[SoapType("PreferredRule", "http://com.test/types/TranscriptionEndpoint")]
public class PreferredRule
{
    public string dictatingPhysician;
    public string voiceWorktype;
}

/// <summary>
/// bytes travels as base64 text; hashCode is a string passed through unchecked.
/// </summary>
[SoapType("Template", "http://com.test/types/TranscriptionEndpoint")]
public class Template
{
    [SoapElement(DataType = "base64Binary")]
    public byte[] bytes;
    public string filename;
    public string hashCode;
}

/// <summary>
/// Does not derive from Report. It repeats every Report member and every ReportEx member except
/// signing, and adds comments, secondSignDate and signoffSecondPhysicianId. The serializer
/// therefore treats it as unrelated to both report types.
/// </summary>
[SoapType("ReportFeedback", "http://com.test/types/TranscriptionEndpoint")]
public class ReportFeedback
{
    public string MTScoreCardNotes;
    public int QATypeIndicator;
    public Order[] additionalOrders;
    public string comments;
    public QAReviewer currentQAReviewer;
    public Physician dictating;
    public string displayId;
    public string documentType;
    public bool downloaded;
    public string firstReportInTrans;
    public string globalTelsarixReportId;
    public string globalTelsarixTransId;
    public string id;
    public int interceptCount;
    public string lastModifiedDate;
    public string lastNoteDate;
    public Order order;
    public string origWordDocFileName;
    public QAReviewer originalQAReviewer;
    public Transcriptionist originalTranscriptionist;
    public Patient patient;
    public string releaseMT;
    public string reportCompletionDate;
    public string reportCreationDate;
    public ReportHistory reportHistory;
    public ReportNote[] reportNotes;
    public int reportPriority;
    public ReportWorktype reportWorktype;
    public RoutingSlip[] routingSlips;
    public int scorecardStatus;
    public string searchBeginCreationDate;
    public string searchBeginDateOfService;
    public string searchBeginLastModifiedDate;
    public string searchEndCreationDate;
    public string searchEndDateOfService;
    public string searchEndLastModifiedDate;
    public int searchIncomplete;
    public int searchRejected;
    public int searchSigned;
    public int searchUnsigned;
    public string secondSignDate;
    public string signDate;
    public string signoffPhysicianId;
    public string signoffSecondPhysicianId;
    public int speechRecognizationIndicator;
    public int srFlag;
    public string status;
    public string tag;
    public string templateName;
    public string transAccount;
    public string transId;
    public string transThreadCurrentReportId;
    public Transcriptionist transcriptionist;
    public Voice voice;
    public string voiceId;
}

/// <summary>
/// charsPerLine is a string, while groupingType is an int.
/// </summary>
[SoapType("ProductivitySearchCriteria", "http://com.test/types/TranscriptionEndpoint")]
public class ProductivitySearchCriteria
{
    public string beginSearchDate;
    public string charsPerLine;
    public string endSearchDate;
    public int groupingType;
    public TransAccount[] transAccounts;
}

/// <summary>
/// Points to its card and transcription through the int scoreCardID and transID; EPV and totalEPV
/// are single-precision floats.
/// </summary>
[SoapType("ScoreCardDetail", "http://com.test/types/TranscriptionEndpoint")]
public class ScoreCardDetail
{
    public float EPV;
    public int count;
    public string creationDate;
    public int errorCategory;
    public int errorType;
    public string errorTypeName;
    public string lastModifiedDate;
    public int scoreCardDetailsID;
    public int scoreCardID;
    public float totalEPV;
    public int transID;
}

/// <summary>
/// Embeds its detail rows and voice notes. transID is an int here, while most other types carry
/// transId as a string.
/// </summary>
[SoapType("ScoreCard", "http://com.test/types/TranscriptionEndpoint")]
public class ScoreCard
{
    public string MTScoreCardNote;
    public string QACurrentRequestDate;
    public string QACurrentScoringDate;
    public string QAEditor;
    public string QANote;
    public string QAOriginalRequestDate;
    public string QAOriginalScoringDate;
    public string QASubmissionDate;
    public int QAType;
    public string currentScoringStartDate;
    public string originalMT;
    public string originalQAEditor;
    public string originalScoringStartDate;
    public int reportID;
    public ScoreCardDetail[] scoreCardDetail;
    public int scoreCardID;
    public int status;
    public float totalEPV;
    public int transID;
    public string transcriptionist;
    public int validRequest;
    public VoiceNote[] voiceNote;
}

[SoapType("Announcement", "http://com.test/types/TranscriptionEndpoint")]
public class Announcement
{
    public int announcementId;
    public bool enabled;
    public string lastModifiedDate;
    public string text;
    public string textSvSe;
    public string title;
}

/// <summary>
/// Refers to its account three ways at once: the nested Account, the transAccount string and the
/// int transAccountId.
/// </summary>
[SoapType("AccountRouting", "http://com.test/types/TranscriptionEndpoint")]
public class AccountRouting
{
    public Account account;
    public string faxNumber;
    public bool faxingEnabled;
    public string transAccount;
    public int transAccountId;
}

/// <summary>
/// Rates are doubles; loginFailures and sessionTimeout are ints. Every date is a string, so no time
/// arithmetic happens in this type.
/// </summary>
[SoapType("Account", "http://com.test/types/TranscriptionEndpoint")]
public class Account
{
    public double MTRate;
    public double QARate;
    public int accountId;
    public bool active;
    public string cellPhone;
    public bool changePasswordNextLogon;
    public string city;
    public string comment;
    public string country;
    public string createdBy;
    public string creationDate;
    public string defaultComponent;
    public string dob;
    public string email;
    public string fax;
    public string firstName;
    public string gender;
    public string homePhone;
    public string jobFinderSearchResults;
    public string lastLoginAttemptDate;
    public string lastLoginDate;
    public string lastName;
    public string lastUpdateBy;
    public string lastUpdateComment;
    public string lastUpdateDate;
    public int loginFailures;
    public string middleName;
    public string officePhone;
    public string pager;
    public string password;
    public string poolNumberJobs;
    public string preferredNumberJobs;
    public string preferredRules;
    public string routingCode;
    public int sessionTimeout;
    public string setPasswordDate;
    public string state;
    public string title;
    public string username;
    public string zip;
}

/// <summary>
/// Extends RequestStatus with the Voice the request concerns, and declares a single status code
/// value of 0.
/// </summary>
[SoapType("VoiceRequestStatus", "http://com.test/types/TranscriptionEndpoint")]
public class VoiceRequestStatus : RequestStatus
{
    public Voice voice;

    /// <summary>Values of status for a voice request (SUCCESS as the server sends it).</summary>
    public enum Code { VOICE_SUCCESS = 0 }
}
