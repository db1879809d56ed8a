/*
 * Removes protection from one PDF through the remote service. The file is uploaded, and its asset
 * ID and the given password form the request for the removeprotection endpoint. The job location
 * is polled, and the single result asset is downloaded to the temporary path. The steps block in
 * order and share one request ID created for each call.
 */
using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.removeProtection;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;

namespace Adobe.PDFServicesSDK.core.service
{
    public class RemoveProtectionService
    {
        private static readonly ILog Logger = LogProvider.For<RemoveProtectionService>();

        /// <summary>
        /// Generate unprotect PDF
        /// </summary>
        /// <param name="password"></param>
        /// <exception cref="ServiceApiException"></exception>
        /// <exception cref="SDKException"></exception>
        public static void RemoveProtection(InternalExecutionContext context, FileRefImpl sourceFileRef, String password, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Beginning Remove Protection operation execution on the input file");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            try
            {
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];

                // The password travels only inside this request; none of the log lines here
                // include it.
                RemoveProtectionRequest removeProtectionRequest = new RemoveProtectionRequest(assetID, password);

                string location = PlatformAPI.CreateJob(context, removeProtectionRequest, "/operation/removeprotection", operation, requestID);

                // Only the single Asset of the poll result is read, which gives the cloud URI to
                // download.
                var targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;
                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug("Protection removed successfully");
                // The elapsed TickCount milliseconds cover upload, job creation, polling and
                // download.
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                // The InvalidOperationException is kept as the inner exception; other exception
                // types leave the method unchanged.
                throw new SDKException("Unexpected error while performing Remove Protection operation", ioe);
            }
        }
    }
}
