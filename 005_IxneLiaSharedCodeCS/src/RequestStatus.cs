/*
 * SOAP-encoded status record; VoiceRequestStatus instances may also be serialized in its place.
 */
using System.Xml.Serialization;

[SoapType("RequestStatus", "http://com.test/types/TranscriptionEndpoint")] [SoapInclude(typeof(VoiceRequestStatus))]
public class RequestStatus
{
    public string description;
    /// <summary>
    /// FAILURE, SUCCESS and WARNING are per-instance fields, not constants.
    /// </summary>
    public int FAILURE;
    public int status;
    public int SUCCESS;
    public int WARNING;
}
