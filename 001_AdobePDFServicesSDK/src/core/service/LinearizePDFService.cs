/*
 * Linearizes one PDF through the remote service. The steps are upload, job creation at the
 * linearizepdf endpoint with only the asset ID, polling of the returned location, and download of
 * the single result asset to the temporary path. They run in order under one request ID.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.linearizePDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    public class LinearizePDFService
    {
        private static readonly ILog Logger = LogProvider.For<LinearizePDFService>();

        /// <summary>
        /// Method to linearize a given PDF file.
        /// </summary>
        /// <param name="sourceFileRef">Input FileRef</param>
        /// <param name="operation">Operation to be performed</param>
        public static void LinearizePDF(InternalExecutionContext context, FileRefImpl sourceFileRef, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Performing Linearize on an input file");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            try
            {
                // Upload assets
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];

                // No options are sent; the asset ID alone describes the job.
                LinearizePDFRequest linearizePdfRequest = new LinearizePDFRequest(assetID);
                // Call server to get the job location
                string location = PlatformAPI.CreateJob(context, linearizePdfRequest, "/operation/linearizepdf", operation, requestID);

                // Only the single Asset of the poll result is read; its cloud URI is passed to the
                // download below.
                string targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;

                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug("FileSource has been successfully Linearized to PDF");
                // Latency is the number of TickCount milliseconds since startTime, covering
                // everything from upload through download.
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                // The unauthorized failure is rewrapped with its request ID, status code and error
                // code intact; only this type and InvalidOperationException are translated.
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while linearize pdf operation", ioe);
            }
        }
    }
}
