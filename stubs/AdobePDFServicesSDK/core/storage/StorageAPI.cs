// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Adobe.PDFServicesSDK.core.discovery;
using Adobe.PDFServicesSDK.core.dto.request.storage;
using Adobe.PDFServicesSDK.core.dto.response.storage;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.core.io;
using RestSharp;

namespace Adobe.PDFServicesSDK.core.storage
{
    /// <summary>
    /// Moves files to and from the service's storage: asks for upload addresses, uploads the files to
    /// them and downloads results. Each list's answers come back in the order of the list.
    /// </summary>
    internal static class StorageAPI
    {
        public static async Task<List<HttpBaseResponse<AssetUploadURIResponse>>> CreateAssetUploadPreSignedURIs(
            InternalExecutionContext context, List<AssetUploadURIRequest> assetURIRequests, string requestID)
        {
            var responses = await Task.WhenAll(assetURIRequests.Select(assetURIRequest =>
                HttpClient.GetInstance().ExecuteRequestAsync<AssetUploadURIResponse>(
                    new HttpBaseRequest(context.PdfServicesUri.TrimEnd('/') + "/assets", Method.POST)
                        .SetAuthenticator(context.Authenticator)
                        .AddRequestKey(RequestKey.UPLOAD.Key)
                        .AddHeader(ApiDefaultRequestHeaders.REQUEST_ID_HEADER_KEY, requestID)
                        .AddRequestBody(assetURIRequest)
                        .WithHttpConfigParams(context.HttpConfigParams))));
            return responses.ToList();
        }

        public static async Task UploadAssets(InternalExecutionContext context, List<string> uploadURIs,
            List<FileRefImpl> sourceFileRefList, string requestID)
        {
            for (var index = 0; index < uploadURIs.Count; index++)
            {
                await HttpClient.GetInstance().ExecuteRequestAsync<object>(
                    new HttpBaseRequest(uploadURIs[index], Method.PUT)
                        .AddRequestKey(RequestKey.CLOUD_UPLOAD.Key)
                        .AddHeader(ApiDefaultRequestHeaders.REQUEST_ID_HEADER_KEY, requestID)
                        .AddHeader(ApiDefaultRequestHeaders.CONTENT_TYPE_HEADER_NAME, sourceFileRefList[index].MediaType)
                        .SetSourceFile(sourceFileRefList[index])
                        .WithHttpConfigParams(context.HttpConfigParams));
            }
        }

        public static async Task<List<HttpBaseResponse<object>>> GetAssets(InternalExecutionContext context,
            List<string> uris, string requestID)
        {
            var responses = new List<HttpBaseResponse<object>>();
            foreach (var uri in uris)
            {
                responses.Add(await HttpClient.GetInstance().ExecuteRequestAsync<object>(
                    new HttpBaseRequest(uri, Method.GET)
                        .AddRequestKey(RequestKey.CLOUD_DOWNLOAD.Key)
                        .AddHeader(ApiDefaultRequestHeaders.REQUEST_ID_HEADER_KEY, requestID)
                        .WithHttpConfigParams(context.HttpConfigParams)));
            }

            return responses;
        }
    }
}
