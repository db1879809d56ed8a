/*
 * Rotates pages of one PDF through a single remote job: upload the source, create a
 * page-manipulation job from the page actions, poll until it finishes, and download the one result
 * asset to the temporary path. Every step blocks on its async call and shares one request ID.
 * Unauthorized responses become ServiceApiException and InvalidOperationException becomes
 * SDKException, while other exceptions propagate as they are.
 */
using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.pageManipulation;
using Adobe.PDFServicesSDK.core.dto.request.pageManipulation.rotatePages;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.storage;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.exception;

namespace Adobe.PDFServicesSDK.core.service
{
    public class RotatePagesService
    {
        private static readonly ILog Logger = LogProvider.For<RotatePagesService>();

        public static void RotatePages(InternalExecutionContext context, FileRefImpl sourceFileRef,
            List<PageAction> pageActions, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Beginning Rotate Pages operation execution on the input file");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            try
            {
                var inputAssetIds = StorageService.UploadAssets(context, new List<FileRefImpl>() {sourceFileRef}, requestID)
                    .GetAwaiter().GetResult();
                // Only the first asset ID is used, matching the one-element upload list.
                var rotatePagesRequest = new RotatePagesRequest(inputAssetIds[0], pageActions);
                var jobID = PlatformAPI.CreateJob(context, rotatePagesRequest,
                    "/operation/pagemanipulation",
                    operation, requestID);
                // The result location is read from Asset of the poll result.
                var resultURI = PlatformAPI.StatusPoll(context, jobID, requestID).Asset.CloudUri;
                StorageService.DownloadAssets(context, new List<string>() {resultURI}, new List<string>() {temporaryDestinationPath},
                    requestID).GetAwaiter().GetResult();
                Logger.Debug("FileSource pages has been successfully rotated");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, " +
                             $"Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException e)
            {
                throw new ServiceApiException(e.Message, e.RequestId, e.StatusCode, e.ErrorCode);
            }
            catch (InvalidOperationException e)
            {
                throw new SDKException("Unexpected error while performing Rotate Pages operation", e);
            }
        }
    }
}
