/*
 * Sends HttpBaseRequest objects through one shared RestSharp client and turns each reply into an
 * HttpBaseResponse or a typed exception. CreateRestRequest first attaches the session token
 * (except for cloud upload and download) and copies every request part into a RestRequestBuilder.
 * Execute wraps the synchronous send in a Polly policy that refreshes the token when an
 * UnauthorizedRequestException escapes, while ExecuteRequestAsync sends once without that policy.
 * CreateHttpBaseResponse reads success bodies as raw bytes or JSON and maps failures through a
 * fixed order of checks: gateway codes, transport errors, unauthenticated calls, cloud storage XML
 * errors, listed failure codes, then a catch-all.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading.Tasks;
using System.Xml;
using Adobe.PDFServicesSDK.core.cpf.dto.response;
using Adobe.PDFServicesSDK.core.discovery;
using Adobe.PDFServicesSDK.core.dto.response;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Newtonsoft.Json;
using Polly;
using RestSharp;

namespace Adobe.PDFServicesSDK.core.http
{
    public class HttpClient
    {
        private readonly RestClient restClient;
        private static readonly ILog Logger = LogProvider.For<HttpClient>();
        /// <summary>
        /// Number of extra attempts the auth retry policy allows after the first send.
        /// </summary>
        private static readonly int MaxRetryCount = 0;

        /// <summary>
        /// Statuses whose JSON body is parsed as a platform error: 429 becomes
        /// ServiceUsageException and the rest ServiceApiException. The gateway codes in HttpErrors
        /// are handled earlier.
        /// </summary>
        private static readonly IList<HttpStatusCode> FailureResponseCodes = new List<HttpStatusCode>
        {
            HttpStatusCode.BadRequest,
            HttpStatusCode.Unauthorized,
            HttpStatusCode.NotFound,
            (HttpStatusCode) 429,
            HttpStatusCode.InternalServerError,
            HttpStatusCode.Forbidden
        };

        /// <summary>
        /// Created by GetInstance on first use and reused for every later call.
        /// </summary>
        private static HttpClient httpClient;
        private const string INVALID_TOKEN_ERROR = "invalid_token";


        private HttpClient()
        {
            // A process-wide ServicePointManager setting, applied when the first instance is
            // created; it raises the number of concurrent connections allowed per host endpoint.
            ServicePointManager.DefaultConnectionLimit = 100;
            restClient = new RestClient();
        }

        /// <summary>
        /// To reuse TCP connection, the implementation uses a singleton instance of RestClient/RestRequest
        /// </summary>
        /// <returns></returns>
        public static HttpClient GetInstance()
        {
            // The first call builds the client, which also applies the connection limit; later
            // calls return the same object.
            if (httpClient == null)
            {
                httpClient = new HttpClient();
            }

            return httpClient;
        }

        /// <summary>
        /// Executes the request with retry enabled on authentication failure.
        /// Authentication failure can happen when session token is expired and new session token needs to be refreshed and
        /// request should be retried with new token
        /// </summary>
        /// <param name="baseRequest"></param>
        /// <param name="T"></param>
        /// <returns></returns>
        /// <exception cref="SDKException"></exception>
        public HttpBaseResponse<T> Execute<T>(HttpBaseRequest baseRequest)
        {
            // Each attempt rebuilds the RestRequest through ExecuteRequest, so headers, files and
            // body are added afresh on a retry.
            return GetAuthRetryPolicy<T>(baseRequest).Execute(() => { return ExecuteRequest<T>(baseRequest); });
        }

        /// <summary>
        /// Handles only UnauthorizedRequestException. On each retry the callback calls
        /// AuthenticateAfterTokenRefresh, which writes a refreshed Bearer header into the shared
        /// request before the next attempt; any other exception propagates at once.
        /// </summary>
        private Polly.Retry.RetryPolicy<HttpBaseResponse<T>> GetAuthRetryPolicy<T>(HttpBaseRequest baseRequest)
        {
            return Policy<HttpBaseResponse<T>>.Handle<UnauthorizedRequestException>().Retry(MaxRetryCount,
                (exception, retryCount) =>
                {
                    if (retryCount <= MaxRetryCount)
                    {
                        baseRequest.AuthenticateAfterTokenRefresh();
                    }
                });
        }

        /// <summary>
        /// Sends once without the auth retry policy; failures surface from CreateHttpBaseResponse
        /// as exceptions on the returned task.
        /// </summary>
        public async Task<HttpBaseResponse<T>> ExecuteRequestAsync<T>(HttpBaseRequest baseRequest)
        {
            var restRequest = CreateRestRequest<T>(baseRequest);
            var restResponse = await restClient.ExecuteAsync(restRequest);
            return CreateHttpBaseResponse<T>(restResponse, baseRequest);
        }

        /// <summary>
        /// RestSharp's Execute returns a response object instead of throwing on HTTP errors, so all
        /// failure handling happens in CreateHttpBaseResponse.
        /// </summary>
        private HttpBaseResponse<T> ExecuteRequest<T>(HttpBaseRequest baseRequest)
        {
            var restRequest = CreateRestRequest<T>(baseRequest);
            var restResponse = restClient.Execute(restRequest);

            return CreateHttpBaseResponse<T>(restResponse, baseRequest);
        }

        /// <summary>
        /// Wraps the response values in an HttpBaseResponse object
        /// </summary>
        /// <param name="restResponse"></param>
        /// <param name="baseRequest"></param>
        /// <returns></returns>
        /// <exception cref="SDKException"></exception>
        private HttpBaseResponse<T> CreateHttpBaseResponse<T>(IRestResponse restResponse,
            HttpBaseRequest baseRequest)
        {
            // In RestSharp, IsSuccessful means a 2xx status on a completed response.
            if (restResponse.IsSuccessful)
            {
                try
                {
                    // Only a 200 has its body read; other 2xx codes such as 201 or 204 fall
                    // through to the headers-only response below.
                    if (restResponse.StatusCode == HttpStatusCode.OK)
                    {
                        // Download replies keep the raw bytes and skip JSON parsing, leaving
                        // ResponseBody at its default.
                        if (baseRequest.RequestKey.Equals(RequestKey.CLOUD_DOWNLOAD.Key))
                        {
                            return new HttpBaseResponse<T>(restResponse.Headers, restResponse.RawBytes,
                                restResponse.StatusCode);
                        }
                        else
                        {
                            // Newtonsoft parses the whole content into T; malformed JSON raises a
                            // JsonException, which the catch below turns into an SDKException.
                            var responseBody = JsonConvert.DeserializeObject<T>(restResponse.Content);
                            return new HttpBaseResponse<T>(restResponse.Headers, responseBody,
                                restResponse.StatusCode);
                        }
                    }

                    return
                        new HttpBaseResponse<T>(restResponse.Headers,
                            restResponse.StatusCode); //case success with no content
                }
                catch (JsonException e)
                {
                    Logger.Error(string.Format("Error while deserializing object from the response content {0}",
                        restResponse.Content));
                    throw new SDKException(
                        "Error while reading json content from the response", e);
                }
            }
            else
            {
                var responseCode = (int) restResponse.StatusCode;
                // The id comes from the outgoing request headers, not from the reply, and falls
                // back to UnknownRequestID.
                var requestId = GetRequestTrackingId(baseRequest.Headers);

                // Checked first: for 502, 503, 504 and 413 the body is ignored and the message
                // comes from HttpErrors, whatever the kind of request. For example, a 503 throws
                // ServiceApiException with the overload message and code 503.
                if (HttpErrors.Contains(restResponse.StatusCode))
                {
                    var errorMessage =
                        HttpErrors.GetErrorMessage(restResponse.StatusCode);
                    Logger.Error(
                        string.Format(
                            "Gateway error (http status code={0}, errorMessage={1}, requestId={2})",
                            responseCode, errorMessage, requestId));
                    throw new ServiceApiException(
                        string.Format("Error response received for the request: {0}", errorMessage), requestId,
                        responseCode);
                }

                // Next come RestSharp-level failures such as a timeout or a dropped connection,
                // where the message comes from RestSharp rather than from the body.
                if (restResponse.ErrorException != null)
                {
                    Logger.Error(
                        string.Format(
                            "Error while processing the http request (http status code={0}, errorMessage={1}, requestId={2})",
                            responseCode, restResponse.ErrorMessage, requestId));
                    throw new ServiceApiException(
                        string.Format("Error response received for the request: {0}", restResponse.ErrorMessage),
                        requestId,
                        responseCode);
                }

                // Requests sent without a token get their own parsing, keyed on RequestKey, and
                // every path in this block throws.
                if (!baseRequest.Authenticated)
                {
                    Logger.Error(
                        $"Error response received for the request (status code={responseCode}, error message={restResponse.ErrorMessage}, requestId={requestId})");
                    // For AUTHN, a recognised invalid_token error throws with its rewritten
                    // description; any other body falls through to the generic throw below, with
                    // the raw content as message.
                    if (RequestKey.AUTHN.Key.Equals(baseRequest.RequestKey))
                    {
                        var authenticationErrorResponse = GetAuthenticationErrorResponse(restResponse.Content);
                        if (!ObjectUtil.IsNull(authenticationErrorResponse))
                        {
                            throw new ServiceApiException(authenticationErrorResponse.ErrorDescription,
                                requestId, responseCode);
                        }
                    }
                    else if (RequestKey.AUTHN_PDF_SERVICES.Key.Equals(baseRequest.RequestKey))
                    {
                        // The body is read as a PlatformAPIResponse, and its nested error supplies
                        // the message and the error code.
                        var platformErrorResponse =
                            JsonConvert.DeserializeObject<PlatformAPIResponse>(restResponse.Content)
                                .PlatformApiErrorResponse;
                        Logger.Error(
                            $"Error response received for the request (status code={responseCode},error code-{platformErrorResponse.ErrorCode} error message={platformErrorResponse.Message}, requestId={requestId})");
                        throw new ServiceApiException(platformErrorResponse.Message, requestId,
                            responseCode, platformErrorResponse.ErrorCode);
                    }

                    throw new ServiceApiException(
                        string.Format("Error response received for the request: {0}", restResponse.Content),
                        requestId, responseCode);
                }
                else if (baseRequest.RequestKey == RequestKey.CLOUD_DOWNLOAD.Key ||
                         baseRequest.RequestKey == RequestKey.CLOUD_UPLOAD.Key)
                {
                    // Cloud storage calls are read as XML errors: message and code come from the
                    // Message and Code children of the Error root, and each is null if absent.
                    XmlDocument xmlDocument = new XmlDocument();
                    // A null XmlResolver keeps LoadXml from fetching external DTDs or entities
                    // named in the response.
                    xmlDocument.XmlResolver = null;
                    xmlDocument.LoadXml(restResponse.Content);
                    var errorMessage = xmlDocument.DocumentElement.SelectSingleNode("/Error/Message")
                        ?.InnerText;
                    var errorCode = xmlDocument.DocumentElement.SelectSingleNode("/Error/Code")?.InnerText;
                    if (baseRequest.RequestKey == RequestKey.CLOUD_DOWNLOAD.Key)
                    {
                        Logger.Error(
                            $"Error response received for the request while downloading asset from cloud (status code={responseCode}, error message={errorMessage}, requestId={requestId})");
                    }
                    else
                    {
                        Logger.Error(
                            $"Error response received for the request while uploading asset to cloud (status code={responseCode}, error message={errorMessage}, requestId={requestId})");
                    }

                    throw new ServiceApiException(errorMessage, requestId, responseCode, errorCode);
                }

                // Remaining authenticated calls with a listed status are read as JSON platform
                // errors.
                if (FailureResponseCodes.Contains(restResponse.StatusCode))
                {
                    var platformErrorResponse =
                        JsonConvert.DeserializeObject<PlatformAPIResponse>(restResponse.Content)
                            .PlatformApiErrorResponse;

                    Logger.Error(
                        $"Error response received for the request (status code={responseCode}, error message={platformErrorResponse.Message}, requestId={requestId})");
                    // A 429 becomes ServiceUsageException, a type separate from the
                    // ServiceApiException thrown for the other listed codes.
                    if (responseCode == 429)
                    {
                        throw new ServiceUsageException(platformErrorResponse.Message,
                            requestId, responseCode, platformErrorResponse.ErrorCode);
                    }
                    else
                    {
                        throw new ServiceApiException(platformErrorResponse.Message,
                            requestId, responseCode, platformErrorResponse.ErrorCode);
                    }
                }

                // Any other status, such as 405, ends here with the raw body as message and the
                // error code UNKNOWN.
                Logger.Error(
                    $"Error response received for the request (status code={responseCode}, error message={restResponse.Content}, requestId={requestId})");
                throw new ServiceApiException(
                    string.Format("Error response received for the request: {0}", restResponse.Content), requestId,
                    responseCode, "UNKNOWN");
            }
        }

        /// <summary>
        /// Looks up the id header on the request itself, so that log lines and exceptions can be
        /// matched to the call.
        /// </summary>
        private string GetRequestTrackingId(Dictionary<string, string> headers)
        {
            if (!headers.TryGetValue(ApiDefaultRequestHeaders.REQUEST_ID_HEADER_KEY, out var requestId))
            {
                requestId = "UnknownRequestID";
            }

            return requestId;
        }

        /// <summary>
        /// Returns an error only when the parsed body's error code is exactly invalid_token. Its
        /// description is then replaced by one of two fixed messages, chosen by whether the
        /// original mentions failing to match the JWT signature. Anything else, including
        /// unparsable JSON (which is logged), yields null.
        /// </summary>
        private AuthenticationErrorResponse GetAuthenticationErrorResponse(string authErrorResponseBody)
        {
            try
            {
                AuthenticationErrorResponse errorResponse =
                    JsonConvert.DeserializeObject<AuthenticationErrorResponse>(authErrorResponseBody);

                if (!ObjectUtil.IsNull(errorResponse) && !String.IsNullOrEmpty(errorResponse.ErrorCode) &&
                    errorResponse.ErrorCode.Equals(INVALID_TOKEN_ERROR))
                {
                    errorResponse.ErrorDescription =
                        errorResponse.ErrorDescription.Contains(
                            "Could not match JWT signature to any of the bindings")
                            ? "Your certificate for PDF Services API credentials might have expired. Please visit Adobe IO Console(http://console.adobe.io/) to update your public certificate to use the same credentials."
                            : "Either your certificate for PDF Services API credentials has expired or an invalid Organization_ID/Account_ID has been used in credentials. Please visit Adobe IO Console(http://console.adobe.io/) to update your public certificate to use the same credentials or to check the value of Organization Id or Account ID.";
                    return errorResponse;
                }
            }
            catch (Exception exception)
            {
                Logger.Error(
                    $"Error response received for the request: {exception}");
            }

            return null;
        }

        /// <summary>
        /// Authenticate runs on every build, so each attempt fetches the current session token;
        /// cloud upload and download requests skip it and get no Bearer header from this step. The
        /// builder steps then copy URI, headers, query, files, timeout, form parameters, JSON body
        /// and raw source file, in that order.
        /// </summary>
        private IRestRequest CreateRestRequest<T>(HttpBaseRequest baseRequest)
        {
            if (baseRequest.RequestKey != RequestKey.CLOUD_UPLOAD.Key &&
                baseRequest.RequestKey != RequestKey.CLOUD_DOWNLOAD.Key)
            {
                baseRequest.Authenticate();
            }

            return new RestRequestBuilder(baseRequest.Method)
                .SetUriWithParamters(baseRequest.UriTemplate, baseRequest.UriParameters)
                .AddHttpHeaders(baseRequest.Headers)
                .AddQueryParameters(baseRequest.QueryParameters)
                .AddFile(baseRequest.StreamContent)
                .SetTimeout(baseRequest.HttpConfigParams)
                .AddRequestParameters(baseRequest.RequestParameters)
                .AddRequestBody(baseRequest.Body)
                .AddSourceFile(baseRequest.GetSourceFile)
                .Build();
        }
    }
}
