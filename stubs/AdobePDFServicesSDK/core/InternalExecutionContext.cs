// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;
using Adobe.PDFServicesSDK.core.auth;
using Adobe.PDFServicesSDK.core.http;

namespace Adobe.PDFServicesSDK.core
{
    /// <summary>
    /// The service's base address, the authenticator that gives its tokens and the HTTP timeouts.
    /// </summary>
    public class InternalExecutionContext : ExecutionContext
    {
        public InternalExecutionContext(IAuthenticator authenticator, string pdfServicesUri,
            HttpConfigParams httpConfigParams)
        {
            Authenticator = authenticator;
            PdfServicesUri = pdfServicesUri;
            HttpConfigParams = httpConfigParams;
        }

        public IAuthenticator Authenticator { get; }

        /// <summary>
        /// Base address of the service, e.g. "http://127.0.0.1:8080"; operation paths are appended.
        /// </summary>
        public string PdfServicesUri { get; }

        public HttpConfigParams HttpConfigParams { get; }

        public void Validate()
        {
            if (Authenticator == null)
            {
                throw new ArgumentException("Client context has no authenticator");
            }

            if (!Uri.TryCreate(PdfServicesUri, UriKind.Absolute, out _))
            {
                throw new ArgumentException("Client context has no valid service address");
            }
        }
    }
}
