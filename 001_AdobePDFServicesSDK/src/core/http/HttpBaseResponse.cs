/*
 * Immutable result of an HTTP call as HttpClient builds it: response headers, the status code, and
 * either a deserialized body of type T or the raw bytes of a download. Each constructor fills one
 * case, and the part it leaves out stays default(T) or null, so callers read ResponseBody or
 * RawBytes according to the kind of request.
 */
using RestSharp;
using System.Collections.Generic;
using System.Net;

namespace Adobe.PDFServicesSDK.core.http
{
    public class HttpBaseResponse<T>
    {
        private readonly IList<Parameter> headers;
        private readonly HttpStatusCode responseCode;
        private readonly T responseBody;
        private readonly byte[] rawBytes;

        public HttpBaseResponse(IList<Parameter> headers,
            T responseBody, HttpStatusCode responseCode)
        {
            this.headers = headers;
            this.responseBody = responseBody;
            this.responseCode = responseCode;
        }

        /// <summary>
        /// Used for successful non-200 replies, where no body is read.
        /// </summary>
        public HttpBaseResponse(IList<Parameter> headers,
            HttpStatusCode responseCode)
        {
            this.headers = headers;
            this.responseCode = responseCode;
        }

        public HttpBaseResponse(IList<Parameter> headers, byte[] rawBytes,
            HttpStatusCode responseCode)
        {
            this.headers = headers;
            this.rawBytes = rawBytes;
            this.responseCode = responseCode;
        }

        public IList<Parameter> Headers => headers;

        public T ResponseBody => responseBody;

        public HttpStatusCode ResponseCode => responseCode;

        public byte[] RawBytes => rawBytes;
    }
}
