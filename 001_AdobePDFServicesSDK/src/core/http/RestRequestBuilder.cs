/*
 * Fluent wrapper that fills one RestSharp request from the parts of an HttpBaseRequest and hands
 * it out through Build. Each method changes the same request and returns the builder. The body,
 * source file, file list and timeout steps skip null input, while the header, query and parameter
 * steps expect non-null dictionaries.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using RestSharp;
using UriTemplate.Core;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.util;

namespace Adobe.PDFServicesSDK.core.http
{
    public class RestRequestBuilder
    {
        private readonly IRestRequest restRequest;

        public RestRequestBuilder(Method method)
        {
            restRequest = new RestRequest(method);
            // Starts from an empty parameter list, so only what the add methods supply is sent.
            restRequest.Parameters.Clear();
        }

        public RestRequestBuilder AddHttpHeaders(Dictionary<string, string> httpHeaders)
        {
            foreach (var httpHeader in httpHeaders)
            {
                restRequest.AddHeader(httpHeader.Key, httpHeader.Value);
            }

            return this;
        }

        /// <summary>
        /// Expands named placeholders into the request resource; for example, template /assets/{id}
        /// with id=42 gives /assets/42.
        /// </summary>
        public RestRequestBuilder SetUriWithParamters(string uriTemplate, Dictionary<string, string> uriParameters)
        {
            var uri = new UriTemplate.Core.UriTemplate(uriTemplate);
            restRequest.Resource = uri.BindByName(uriParameters).ToString();
            return this;
        }

        public RestRequestBuilder AddQueryParameters(Dictionary<string, string> queryParameters)
        {
            foreach (var queryParam in queryParameters)
            {
                restRequest.AddQueryParameter(queryParam.Key, queryParam.Value);
            }

            return this;
        }

        public RestRequestBuilder AddRequestParameters(Dictionary<string, string> requestParameters)
        {
            foreach (var requestParameter in requestParameters)
            {
                // With GetOrPost, RestSharp puts these in the query string for GET and in a form
                // body for POST or PUT.
                restRequest.AddParameter(requestParameter.Key, requestParameter.Value, ParameterType.GetOrPost);
            }

            return this;
        }

        public RestRequestBuilder AddRequestBody(object body)
        {
            if (body != null)
            {
                // Newtonsoft serializes the body with indentation before RestSharp receives it.
                restRequest.AddJsonBody(JsonConvert.SerializeObject(body,
                    Formatting.Indented));
            }

            return this;
        }


        public RestRequestBuilder AddSourceFile(FileRefImpl sourceFile)
        {
            if (sourceFile != null)
            {
                // RestSharp uses the name of a RequestBody parameter as its content type, so
                // MediaType becomes the Content-Type of the raw bytes.
                restRequest.AddParameter(sourceFile.MediaType, sourceFile.GetRawBytes(), ParameterType.RequestBody);
            }

            return this;
        }

        public RestRequestBuilder AddFile(IList<StreamContent> streamContentList)
        {
            if (!ObjectUtil.IsNull(streamContentList))
            {
                foreach (StreamContent stream_content in streamContentList)
                {
                    var fieldName = stream_content.Name;
                    var fileName = stream_content.FileName;
                    var fileAsStream = stream_content.InputStream;
                    // CopyTo is passed as a writer, so the stream is read when the request is
                    // sent, not here; it must stay open and report its Length until then.
                    restRequest.AddFile(fieldName, fileAsStream.CopyTo, fileName, fileAsStream.Length);
                }
            }

            return this;
        }

        public RestRequestBuilder SetTimeout(HttpConfigParams httpConfigParams)
        {
            if (httpConfigParams != null)
            {
                // Both values are assigned together, so a field left unset in the config is
                // applied as 0.
                restRequest.Timeout = httpConfigParams.Timeout;
                restRequest.ReadWriteTimeout = httpConfigParams.ReadWriteTimeout;
            }

            return this;
        }

        public IRestRequest Build()
        {
            return restRequest;
        }
    }
}
