// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;
using System.Linq;
using System.Threading;
using Adobe.PDFServicesSDK.core.discovery;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.core.dto.response;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using RestSharp;

namespace Adobe.PDFServicesSDK.core.api
{
    /// <summary>
    /// Creates an operation's job at the service and waits for its result.
    /// </summary>
    internal class PlatformAPI
    {
        private static readonly ILog Logger = LogProvider.For<PlatformAPI>();

        /// <summary>
        /// Posts the job's JSON to the operation's path and returns the job's status address, which
        /// the service gives in the Location header.
        /// </summary>
        private PlatformAPI()
        {
        }

        public static string CreateJob(InternalExecutionContext context, PlatformApiDTO request, string path,
            string operation, string requestID)
        {
            var baseRequest = new HttpBaseRequest(context.PdfServicesUri.TrimEnd('/') + path, Method.POST)
                .SetAuthenticator(context.Authenticator)
                .AddRequestKey(RequestKey.PDF_SERVICES.Key)
                .AddHeader(ApiDefaultRequestHeaders.REQUEST_ID_HEADER_KEY, requestID)
                .AddHeader(ApiDefaultRequestHeaders.X_DCSDK_OPS_INFO_HEADER_NAME, operation)
                .AddHeader(ApiDefaultRequestHeaders.APP_API_INFO_HEADER_NAME, ApiDefaultRequestHeaders.APP_API_INFO)
                .AddRequestBody(request)
                .WithHttpConfigParams(context.HttpConfigParams);
            var response = HttpClient.GetInstance().Execute<object>(baseRequest);
            var location = GetHeader(response, ApiDefaultRequestHeaders.LOCATION_HEADER_NAME);
            if (string.IsNullOrEmpty(location))
            {
                throw new SDKException($"The service gave no job location for {operation} (requestId={requestID})");
            }

            Logger.Debug($"Job of {operation} created at {location}");
            return location;
        }

        /// <summary>
        /// Asks for the job's status until it is no longer in progress, waiting the seconds the
        /// service asks for in Retry-After (one second when it gives none). A failed job throws
        /// ServiceApiException with the service's error.
        /// </summary>
        public static PlatformAPIResponse StatusPoll(InternalExecutionContext context, string location, string requestID)
        {
            while (true)
            {
                var baseRequest = new HttpBaseRequest(location, Method.GET)
                    .SetAuthenticator(context.Authenticator)
                    .AddRequestKey(RequestKey.STATUS.Key)
                    .AddHeader(ApiDefaultRequestHeaders.REQUEST_ID_HEADER_KEY, requestID)
                    .WithHttpConfigParams(context.HttpConfigParams);
                var response = HttpClient.GetInstance().Execute<PlatformAPIResponse>(baseRequest);
                var status = response.ResponseBody;
                if (status == null || status.Status == PlatformAPIResponse.STATUS_IN_PROGRESS)
                {
                    int.TryParse(GetHeader(response, "Retry-After"), out var seconds);
                    Thread.Sleep(TimeSpan.FromSeconds(Math.Max(seconds, 1)));
                    continue;
                }

                if (status.Status == PlatformAPIResponse.STATUS_FAILED)
                {
                    var error = status.PlatformApiErrorResponse;
                    throw new ServiceApiException(error?.Message ?? "The job failed", requestID,
                        error?.Status ?? (int) response.ResponseCode, error?.ErrorCode);
                }

                return status;
            }
        }

        private static string GetHeader<T>(HttpBaseResponse<T> response, string name)
        {
            return response.Headers?
                .FirstOrDefault(header => string.Equals(header.Name, name, StringComparison.OrdinalIgnoreCase))?
                .Value?.ToString();
        }
    }
}
