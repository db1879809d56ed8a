/*
 * Protects one PDF through the remote service. The file is uploaded, and its asset ID and the
 * protect options form the request for the protectpdf endpoint. The job location is polled, and
 * the single result asset is downloaded to the temporary path. All steps block in order under one
 * request ID.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.cpf.dto.request.protectPDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.protectpdf;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    /// <summary>
    /// Declared without an access modifier, so this class is internal to its assembly, unlike the
    /// public services beside it.
    /// </summary>
    class ProtectPDFService
    {
        private static readonly ILog Logger = LogProvider.For<ProtectPDFService>();

        /// <summary>
        /// Generate protect PDF
        /// </summary>
        /// <param name="protectPDFOptions"></param>
        /// <exception cref="ServiceApiException"></exception>
        /// <exception cref="SDKException"></exception>
        public static void ProtectPDF(InternalExecutionContext context, FileRefImpl sourceFileRef, ProtectPDFOptions protectPDFOptions, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Beginning Protect PDF operation execution on the input file");
            int startTime = Environment.TickCount;
            // A new ID on each call ties all four remote steps together in the success log.
            string requestID = Guid.NewGuid().ToString();
            try
            {
                // Waiting with GetAwaiter().GetResult() rethrows the upload's exception unwrapped,
                // which lets the typed catch clauses below match it.
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];

                ProtectPDFRequest protectPDFRequest = new ProtectPDFRequest(assetID, protectPDFOptions);

                string location = PlatformAPI.CreateJob(context, protectPDFRequest, "/operation/protectpdf", operation, requestID);

                var targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;
                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug($"FileSource has been successfully protected");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                // The request ID, status code and error code of the unauthorized failure carry
                // over into the ServiceApiException.
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while performing Protect PDF operation", ioe);
            }
        }
    }
}
