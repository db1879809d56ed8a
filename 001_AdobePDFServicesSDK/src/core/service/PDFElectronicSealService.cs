/*
 * Applies an electronic seal to one PDF through the remote service. The source file is uploaded,
 * along with the seal image when one is given. Their asset IDs and the parameters built from the
 * seal options form the request for the electronicseal endpoint. The job location is polled, and
 * the single result asset is downloaded to the temporary path. Unlike the other services here, the
 * request ID is not generated inside the method; every call shares the ID the caller passes in.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.core.dto.request.electronicSeal;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.electronicseal;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    public class PDFElectronicSealService
    {
        private static readonly ILog Logger = LogProvider.For<PDFElectronicSealService>();

        /// <summary>
        /// Method to seal a given PDF file.
        /// </summary>
        /// <param name="context">Internal context</param>
        /// <param name="sourceFileRef">Input FileRef</param>
        /// <param name="sealOptions">Seal options</param>
        /// <param name="sealImageRef">Seal image reference</param>
        /// <param name="requestID">Unique ID to track the request execution</param>
        /// <param name="operation">Operation to be performed</param>
        public static void SealDocument(InternalExecutionContext context, FileRefImpl sourceFileRef, SealOptions sealOptions, FileRefImpl sealImageRef, string requestID, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Performing electronic seal operation on an input file");
            try
            {
                int startTime = Environment.TickCount;
                // Parameters are built before any upload, so a failure here happens before
                // anything reaches storage; an InvalidOperationException thrown here becomes an
                // SDKException.
                SealParams sealParams = SealParams.createFrom(sealOptions);

                // Upload source asset and seal image asset 
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];
                // This stays null when no seal image is supplied, and the request is then built
                // with a null image asset ID.
                string sealImageAssetID = null;
                if (sealImageRef != null)
                {
                    // The image goes up in a separate upload under the same request ID, so the
                    // source asset ID stays at index 0 of the first call's result.
                    sealImageAssetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sealImageRef }, requestID).GetAwaiter().GetResult()[0];
                }

                PlatformApiDTO pdfElectronicSealRequest = new PDFElectronicSealRequest(assetID, sealImageAssetID, sealParams);
                // Call server to get the job location
                string location = PlatformAPI.CreateJob(context, pdfElectronicSealRequest, "/operation/electronicseal", operation, requestID);

                string targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;

                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug($"PDF file source has been successfully electronically sealed");
                // startTime is taken inside the try, after the first log line, so latency covers
                // everything from parameter building through download.
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch(UnauthorizedRequestException uare)
            {
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while performing PDF Electronic Seal operation", ioe);
            }
        }
    }
}
