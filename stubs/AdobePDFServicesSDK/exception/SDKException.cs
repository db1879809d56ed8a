// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;

namespace Adobe.PDFServicesSDK.exception
{
    /// <summary>
    /// An error in the client itself (reading or writing files, unexpected responses).
    /// </summary>
    public class SDKException : Exception
    {
        public SDKException(string message) : base(message)
        {
        }

        public SDKException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }

    /// <summary>
    /// An error response of the service: the request id this client sent, the HTTP status code and
    /// the service's error code.
    /// </summary>
    public class ServiceApiException : Exception
    {
        public ServiceApiException(string message, string requestId, int statusCode)
            : this(message, requestId, statusCode, null)
        {
        }

        public ServiceApiException(string message, string requestId, int statusCode, string errorCode)
            : base(message)
        {
            RequestId = requestId;
            StatusCode = statusCode;
            ErrorCode = errorCode;
        }

        public string RequestId { get; }

        public int StatusCode { get; }

        public string ErrorCode { get; }

        public override string ToString()
        {
            return $"{GetType().Name}: {Message} (requestId={RequestId}, statusCode={StatusCode}, errorCode={ErrorCode})";
        }
    }

    /// <summary>
    /// The service refused the request because a usage limit was reached (HTTP 429).
    /// </summary>
    public class ServiceUsageException : ServiceApiException
    {
        public ServiceUsageException(string message, string requestId, int statusCode, string errorCode)
            : base(message, requestId, statusCode, errorCode)
        {
        }
    }
}
