using MDT2TestAutomation.SoapReferences.TranscriptionEndpoint;

namespace IxneLia.SharedCodeCS.WebService
{
	/// <summary>
	/// The transcription server's proxy, asking for compressed (gzip/deflate) answers and
	/// decompressing them, which cuts the transfer of large report and voice lists.
	/// </summary>
	public class TranscriptionEndpointWithCompression : TranscriptionEndpoint
	{
		public TranscriptionEndpointWithCompression()
		{
			this.EnableDecompression = true;
		}
	}
}
