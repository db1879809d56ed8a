/*
 * Moves files between local references and remote storage in two batch steps. UploadAssets asks
 * for one pre-signed upload URI per file, keyed by media type, then uploads the files there and
 * returns the asset IDs in response order. DownloadAssets fetches the given URIs and writes each
 * result's bytes to the destination path at the same index.
 */
using Adobe.PDFServicesSDK.core.dto.request.storage;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.storage;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.core.util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Adobe.PDFServicesSDK.exception;


namespace Adobe.PDFServicesSDK.core.service
{
    public class StorageService
    {
        private static readonly ILog Logger = LogProvider.For<StorageService>();

        public static async Task<List<string>> UploadAssets(InternalExecutionContext context, 
            List<FileRefImpl> sourceFileRefList, string requestID)
        {
            // One URI request is made per file, in list order, so responses can be matched back to
            // files by position.
            List<AssetUploadURIRequest> assetURIRequests = sourceFileRefList.Select(sourceFileRef
                => new AssetUploadURIRequest(sourceFileRef.MediaType)).ToList();
			
            var assetURIResponses = await StorageAPI.CreateAssetUploadPreSignedURIs(context, 
                assetURIRequests, requestID);
			
            List<string> assetIDs = new List<string>();
            List<string> uploadURIs = new List<string>();
            foreach (var assetURIResponse in assetURIResponses)
            {
                assetIDs.Add(assetURIResponse.ResponseBody.AssetID);
                uploadURIs.Add(assetURIResponse.ResponseBody.Uri);
            }

            // The IDs are returned only after the upload call has completed without throwing.
            await StorageAPI.UploadAssets(context, uploadURIs, sourceFileRefList, requestID);
            return assetIDs;
        }

        public static async Task DownloadAssets(InternalExecutionContext context, 
            List<string> uris, List<string> destinationPaths, string requestID)
        {
            var assetDownloadURIResponses = await StorageAPI.GetAssets(context, uris, requestID);
            // The loop runs over destinationPaths, so any URIs beyond its length are fetched but
            // not saved.
            for (var index = 0; index < destinationPaths.Count; index++)
            {
                try
                {
                    FilePathUtil.SaveByteArrayToFile(assetDownloadURIResponses[index].RawBytes, destinationPaths[index]);
                }
                catch (Exception e)
                {
                    Logger.Error($"Error {e} while writing downloaded file to location {destinationPaths[index]}");
                    throw new SDKException("Exception encountered while saving file", e);
                }
            }
        }
    }
}
