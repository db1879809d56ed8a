/*
 * Fixed table of gateway-level statuses (503, 504, 502, 413) and their messages for users.
 * HttpClient calls Contains first on every failed reply and, on a match, throws with the text from
 * GetErrorMessage instead of reading the body.
 */
using System.Collections.Generic;
using System.Net;

namespace Adobe.PDFServicesSDK.core.http
{
    internal class HttpErrors
    {
        private static readonly Dictionary<HttpStatusCode, string> errorMap;

        static HttpErrors()
        {
            errorMap = new Dictionary<HttpStatusCode, string>
            {
                {HttpStatusCode.ServiceUnavailable, "The Gateway servers are up, but overloaded with requests. Try again later."},
                {HttpStatusCode.GatewayTimeout, "The Gateway servers are up, but the request couldn't be serviced due to some failure within our stack. Try again later."},
                {HttpStatusCode.BadGateway,"Bad gateway"},
                {HttpStatusCode.RequestEntityTooLarge,"Request entity too large"}
            };
        }
        /// <summary>
        /// An unmapped code gets a generic fallback text, though HttpClient only asks after
        /// Contains has returned true.
        /// </summary>
        public static string GetErrorMessage(HttpStatusCode statusCode)
        {
            if (errorMap.ContainsKey(statusCode))
            {
                return errorMap[statusCode];
            }
            return "Unknown Error. No root cause available for the same";
        }

        public static bool Contains(HttpStatusCode statusCode)
        {
            return (errorMap.ContainsKey(statusCode));
        }
    }
}
