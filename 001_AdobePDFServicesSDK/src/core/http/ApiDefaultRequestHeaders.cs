using System.Reflection;

namespace Adobe.PDFServicesSDK.core.http
{
    /// <summary>
    /// Header names and values used for service requests.
    /// </summary>
    public class ApiDefaultRequestHeaders
    {
        /// <summary>
        /// Request header name for Accept.
        /// </summary>
        public static readonly string ACCEPT_HEADER_NAME = "Accept";

        /// <summary>
        /// Request header name for Content-Type.
        /// </summary>
        public const string CONTENT_TYPE_HEADER_NAME = "Content-Type";

        /// <summary>
        /// Request header value for Accept as application/json.
        /// </summary>
        public const string CONTENT_TYPE_APP_JSON = "application/json";

        /// <summary>
        /// Request header key used to interpret x-request-id value in response.
        /// </summary>
        public static readonly string REQUEST_ID_HEADER_KEY = "x-request-id";

        /// <summary>
        /// Request header value when request id cannot be interpreted from response.
        /// </summary>
        public const string REQUEST_ID_UNAVAILABLE = "UnknownRequestID";

        /// <summary>
        /// Request header value as application/x-www-form-urlencoded
        /// </summary>
        public static readonly string CONTENT_TYPE_FORM_URLENCODED = "application/x-www-form-urlencoded";

        /// <summary>
        /// Request header name for Authorization header.
        /// </summary>
        public static readonly string AUTHORIZATION_HEADER_NAME = "Authorization";

        /// <summary>
        /// Request header name for location in response object.
        /// </summary>
        public static readonly string LOCATION_HEADER_NAME = "Location";

        /// <summary>
        /// Header that carries the client API key.
        /// </summary>
        public static readonly string X_API_KEY_HEADER_NAME = "x-api-key";

        /// <summary>
        /// Header that carries operation info for this SDK.
        /// </summary>
        public static readonly string X_DCSDK_OPS_INFO_HEADER_NAME = "x-dcsdk-ops-info";

        public static readonly string APP_API_INFO_HEADER_NAME = "x-api-app-info";

        public static readonly string APP_API_INFO =
            $"{Assembly.GetExecutingAssembly().GetName().Name}/{Assembly.GetExecutingAssembly().GetName().Version}";
    }
}
