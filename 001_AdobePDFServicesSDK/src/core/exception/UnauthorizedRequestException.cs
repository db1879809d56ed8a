/*
 * A ServiceApiException subtype that the retry policy in HttpClient handles by refreshing the
 * session token before it tries again.
 */
using Adobe.PDFServicesSDK.exception;

namespace Adobe.PDFServicesSDK.core.exception
{
    internal class UnauthorizedRequestException : ServiceApiException
    {
        public UnauthorizedRequestException(string message, string requestId, int statusCode, string errorCode) :
            base(message, requestId, statusCode, errorCode)
        {
        }
    }
}
