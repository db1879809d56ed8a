/*
 * Mutable description of one HTTP call that HttpClient turns into a RestSharp request: URI
 * template with named parameters, method, headers, query and form parameters, a JSON body,
 * multipart stream content, raw source-file bytes and timeouts. Setters return the same instance,
 * so calls chain. Authentication state lives in the headers dictionary: SetAuthenticator stores
 * the API key header, and Authenticate or AuthenticateAfterTokenRefresh write the Bearer
 * Authorization header, so SetAuthenticator must come first for any request left authenticated.
 * RequestKey tells HttpClient which response and error handling path to take.
 */
using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.Logging;
using RestSharp;
using Adobe.PDFServicesSDK.core.auth;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.core.io;

namespace Adobe.PDFServicesSDK.core.http
{
    public class HttpBaseRequest
    {
        private string uriTemplate;
        private Method method;
        private readonly Dictionary<string, string> headers = new Dictionary<string, string>();
        private object body;
        private readonly Dictionary<string, string> uriParameters = new Dictionary<string, string>();
        private readonly Dictionary<string, string> requestParameters = new Dictionary<string, string>();
        private readonly Dictionary<string, string> queryParameters = new Dictionary<string, string>();
        /// <summary>
        /// Both constructors set this to true; only IsRequestAuthenticated(false) turns off the
        /// Authorization header step.
        /// </summary>
        private bool authenticated;
        private IAuthenticator authenticator;
        private IList<StreamContent> streamContent;
        private HttpConfigParams httpConfigParams;
        /// <summary>
        /// HttpClient compares this with RequestKey values to choose download, upload or
        /// authentication handling; it starts null.
        /// </summary>
        private string requestKey;
        private string bodyRequestKey;
        private string targetFormatExtension;
        private FileRefImpl sourceFile;

        public HttpBaseRequest(string uriTemplate, Method method)
        {
            authenticated = true;
            this.uriTemplate = uriTemplate;
            this.method = method;
        }

        /// <summary>
        /// Leaves the URI template null, so SetUriTemplate must be called before the request is
        /// built.
        /// </summary>
        public HttpBaseRequest(Method method)
        {
            this.method = method;
            headers = new Dictionary<string, string>();
            authenticated = true;
            requestKey = null;
        }

        public string UriTemplate => uriTemplate;

        public Method Method => method;

        public IAuthenticator Authenticator => authenticator;

        public Dictionary<string, string> Headers
        {
            get => headers;
        }

        public Dictionary<string, string> RequestParameters => requestParameters;

        public Dictionary<string, string> UriParameters => uriParameters;

        public object Body => body;

        public Dictionary<string, string> QueryParameters => queryParameters;

        public bool Authenticated => authenticated;

        public HttpConfigParams HttpConfigParams => httpConfigParams;

        public string RequestKey => requestKey;

        public IList<StreamContent> StreamContent
        {
            get => streamContent;
            set => streamContent = value;
        }

        public string BodyRequestKey => bodyRequestKey;

        public string TargetFormatExtension => targetFormatExtension;

        public FileRefImpl GetSourceFile => sourceFile;

        public HttpBaseRequest SetUriTemplate(string uriTemplate)
        {
            this.uriTemplate = uriTemplate;
            return this;
        }

        public HttpBaseRequest SetTargetFormatExtension(string targetFormatExtension)
        {
            this.targetFormatExtension = targetFormatExtension;
            return this;
        }

        public HttpBaseRequest SetMethod(Method method)
        {
            this.method = method;
            return this;
        }

        /// <summary>
        /// Calls GetApiKey at once and stores the result as the API key header, so a null
        /// authenticator throws here rather than at send time.
        /// </summary>
        public HttpBaseRequest SetAuthenticator(IAuthenticator authenticator)
        {
            this.authenticator = authenticator;
            headers[ApiDefaultRequestHeaders.X_API_KEY_HEADER_NAME] = this.authenticator.GetApiKey();
            return this;
        }

        /// <summary>
        /// Fetches a session token on every call and overwrites any earlier Authorization header
        /// with Bearer plus the access token; when authenticated is false it does nothing, even
        /// without an authenticator.
        /// </summary>
        public void Authenticate()
        {
            if (authenticated)
            {
                if (authenticator == null)
                {
                    throw new ArgumentException("No Authenticator provided for the request");
                }

                var sessionToken = authenticator.GetSessionToken();
                headers[ApiDefaultRequestHeaders.AUTHORIZATION_HEADER_NAME] =
                    "Bearer " + sessionToken.AccessToken;
            }
        }

        /// <summary>
        /// Works like Authenticate but asks the authenticator for a refreshed token; the retry
        /// callback in HttpClient calls it after an unauthorized failure.
        /// </summary>
        public void AuthenticateAfterTokenRefresh()
        {
            if (authenticated)
            {
                if (authenticator == null)
                {
                    throw new ArgumentException("No Authenticator provided for the request");
                }

                var sessionToken = authenticator.RefreshSessionToken();
                headers[ApiDefaultRequestHeaders.AUTHORIZATION_HEADER_NAME] =
                    "Bearer " + sessionToken.AccessToken;
            }
        }

        /// <summary>
        /// An existing name is overwritten rather than duplicated, and AddHeaders relies on the
        /// same rule.
        /// </summary>
        public HttpBaseRequest AddHeader(string headerName, string headerValue)
        {
            headers[headerName] = headerValue;
            return this;
        }

        public HttpBaseRequest AddHeaders(Dictionary<string, string> headers)
        {
            foreach (var header in headers)
            {
                this.headers[header.Key] = header.Value;
            }

            return this;
        }

        public HttpBaseRequest AddUriParameter(string parameterName, string parameterValue)
        {
            UriParameters[parameterName] = parameterValue;
            return this;
        }

        public HttpBaseRequest AddRequestParameter(string parameterName, string parameterValue)
        {
            RequestParameters[parameterName] = parameterValue;
            return this;
        }

        public HttpBaseRequest AddQueryParameter(string parameterName, string parameterValue)
        {
            queryParameters[parameterName] = parameterValue;
            return this;
        }

        /// <summary>
        /// The list is created on first use, and entries keep insertion order; each becomes one
        /// file part when the request is built.
        /// </summary>
        public HttpBaseRequest AddStreamContent(StreamContent streamContent)
        {
            if (StreamContent == null)
            {
                StreamContent = new List<StreamContent>();
            }

            StreamContent.Add(streamContent);
            return this;
        }

        /// <summary>
        /// Only one body is kept: a later call replaces the earlier object, and null means no JSON
        /// body is added.
        /// </summary>
        public HttpBaseRequest AddRequestBody(object body)
        {
            this.body = body;
            return this;
        }

        public HttpBaseRequest AddBodyRequestKey(string key)
        {
            bodyRequestKey = key;
            return this;
        }

        public HttpBaseRequest AddRequestKey(string requestKey)
        {
            this.requestKey = requestKey;
            return this;
        }

        public HttpBaseRequest SetSourceFile(FileRefImpl sourceFile)
        {
            this.sourceFile = sourceFile;
            return this;
        }

        /// <summary>
        /// Pass false for calls sent without a token; HttpClient then also uses its unauthenticated
        /// error handling.
        /// </summary>
        public HttpBaseRequest IsRequestAuthenticated(bool isAuthenticated)
        {
            authenticated = isAuthenticated;
            return this;
        }

        public HttpBaseRequest WithHttpConfigParams(HttpConfigParams config)
        {
            httpConfigParams = config;
            return this;
        }

        /// <summary>
        /// Carries over only the URI template, the method and a new dictionary with the same
        /// headers. Parameters, body, stream content, authenticator, request key, source file and
        /// config are not copied, and authenticated resets to true.
        /// </summary>
        public HttpBaseRequest Copy()
        {
            return new HttpBaseRequest(UriTemplate, Method).AddHeaders(GetHeadersCopy(headers));
        }

        /// <summary>
        /// Returns a new dictionary, so header edits on the copy leave the original untouched.
        /// </summary>
        private Dictionary<string, string> GetHeadersCopy(Dictionary<string, string> headersToCopy)
        {
            return new Dictionary<string, string>(headersToCopy);
        }
    }
}
