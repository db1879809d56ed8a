// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
namespace Adobe.PDFServicesSDK.core.discovery
{
    /// <summary>
    /// Names the kind of a request, so that HttpClient knows how to read its response.
    /// </summary>
    public class RequestKey
    {
        /// <summary>Token request of the authenticator.</summary>
        public static readonly RequestKey AUTHN = new RequestKey("authn");
        /// <summary>Token request to the PDF services endpoint.</summary>
        public static readonly RequestKey AUTHN_PDF_SERVICES = new RequestKey("authn_pdf_services");
        /// <summary>Request of an upload URI for a new asset.</summary>
        public static readonly RequestKey UPLOAD = new RequestKey("upload");
        /// <summary>Upload of a file to the URI the service gave.</summary>
        public static readonly RequestKey CLOUD_UPLOAD = new RequestKey("cloud_upload");
        /// <summary>Download of a result from the URI the service gave.</summary>
        public static readonly RequestKey CLOUD_DOWNLOAD = new RequestKey("cloud_download");
        /// <summary>Creation of an operation's job.</summary>
        public static readonly RequestKey PDF_SERVICES = new RequestKey("pdf_services");
        /// <summary>Status request of a job.</summary>
        public static readonly RequestKey STATUS = new RequestKey("status");

        private RequestKey(string key)
        {
            Key = key;
        }

        public string Key { get; }
    }
}
