/*
 * Runs one PDF extraction as a blocking chain of remote steps: upload the source file, create an
 * extraction job with the given options, poll until the job finishes, and download the single
 * result to the temporary path. The async storage calls are waited on synchronously, so the
 * calling thread is held for the whole run. One generated request ID ties all calls and the
 * success log together. Unauthorized responses are rethrown as ServiceApiException with their
 * request ID, status and error code, and InvalidOperationException is wrapped in SDKException;
 * other exceptions pass through unchanged.
 */
using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.extractPDF;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.options.extractpdf;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.storage;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.core.dto;

namespace Adobe.PDFServicesSDK.core.service.ExtractPDFService
{
    public class ExtractPDFService
    {
        private static readonly ILog Logger = LogProvider.For<ExtractPDFService>();

        public static void ExtractPDF(InternalExecutionContext context, 
            FileRefImpl sourceFileRef, ExtractPDFOptions extractPdfOptions, string operation, 
            string temporaryDestinationPath)
        {
            // TickCount is in milliseconds and is used only for the latency figure in the success
            // log.
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            Logger.Info("All validations successfully done. Beginning ExtractPDF operation execution");
            try
            {
                var inputAssetIds = StorageService.UploadAssets(context, new List<FileRefImpl>() {sourceFileRef}, requestID)
                    .GetAwaiter().GetResult();
                var extractPDFRequest = new ExtractPDFRequest(inputAssetIds[0], extractPdfOptions);
                var jobID = PlatformAPI.CreateJob(context, extractPDFRequest,
                    "/operation/extractpdf",
                    operation, requestID);
                // The result location is read from Resource of the poll result, whereas the rotate
                // operation reads Asset.
                var resultURI = PlatformAPI.StatusPoll(context, jobID,requestID).Resource.CloudUri;
                StorageService.DownloadAssets(context, new List<string>() { resultURI }, new List<string>() { temporaryDestinationPath },
                    requestID).GetAwaiter().GetResult();
                Logger.Debug("Extract Operation Successful");

                Logger.Debug($"Operation Success Info - Request ID: {requestID}, " +
                             $"Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException e)
            {
                throw new ServiceApiException(e.Message, e.RequestId, e.StatusCode, e.ErrorCode);
            }
            catch (InvalidOperationException e)
            {
                throw new SDKException("Unexpected error while extract pdf operation", e);
            }
        }
    }
}
