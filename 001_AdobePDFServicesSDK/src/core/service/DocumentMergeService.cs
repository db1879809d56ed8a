/*
 * Runs one document-merge job from start to finish. The template file is uploaded, and its asset
 * ID is combined with the JSON data, fragments and output format into a request posted to the
 * document generation endpoint. The returned job location is passed to status polling, and the
 * single result asset is downloaded to the caller's temporary path. Each step blocks on the one
 * before it, and all of them carry the same newly generated request ID.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.documentMerge;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.documentmerge;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    public class DocumentMergeService
    {
        private static readonly ILog Logger = LogProvider.For<DocumentMergeService>();

        /// <summary>
        /// Generate merged document based on JSON data and template file
        /// </summary>
        /// <param name="documentMergeOptions"></param>
        /// <exception cref="ServiceApiException"></exception>
        /// <exception cref="SDKException"></exception>
        public static void MergeDocument(InternalExecutionContext context, FileRefImpl sourceFileRef, DocumentMergeOptions documentMergeOptions, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Beginning Document Merge operation execution on the input file");
            int startTime = Environment.TickCount;
            // A new ID on each call ties the upload, job creation, polling and download together,
            // and the success log prints it.
            string requestID = Guid.NewGuid().ToString();
            string outputExtension = documentMergeOptions.OutputFormat.Format;
            try
            {
                // GetAwaiter().GetResult() blocks and rethrows the task's own exception instead of
                // an AggregateException, so the catch clauses below can match it; only one file is
                // uploaded, so the first asset ID is the only one.
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];
                DocumentMergeRequest documentMergeRequest = new DocumentMergeRequest(assetID, documentMergeOptions.OutputFormat.Format, documentMergeOptions.JsonDataForMerge, documentMergeOptions.Fragments);
                string location = PlatformAPI.CreateJob(context, documentMergeRequest, "/operation/documentgeneration", operation, requestID);
                string targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;

                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug($"Merged Document has been successfully generated to {outputExtension}");
                // TickCount counts milliseconds, so subtracting startTime gives the elapsed time
                // from the first log line to the end of the download.
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                // Only this type and InvalidOperationException are translated; any other exception
                // leaves the method unchanged.
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while performing Document Merge operation", ioe);
            }
        }
    }
}
