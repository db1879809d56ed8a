/*
 * Performs OCR on one PDF through the remote service. The file is uploaded, and its asset ID and
 * the OCR options form the request posted to the ocr endpoint. The job location is polled, and the
 * single output asset is downloaded to the temporary path. The four steps block in sequence and
 * share a request ID generated for each call.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.ocrPDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.ocr;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    public class OCRService
    {
        private static readonly ILog Logger = LogProvider.For<OCRService>();

        /// <summary>
        /// Method to perform OCR on a given PDF file.
        /// </summary>
        /// <param name="sourceFileRef">Input FileRef</param>
        /// <param name="ocrOptions">OCR options</param>
        /// <param name="operation">Operation to be performed</param>
        public static void PerformOCROnPDF(InternalExecutionContext context, FileRefImpl sourceFileRef, OCROptions ocrOptions, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Performing OCR on an input file");
            int startTime = Environment.TickCount;
            // A new ID on each call ties the upload, job, polling and download together for the
            // success log.
            string requestID = Guid.NewGuid().ToString();
            try
            {
                // Upload assets
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];
                
                OCRPDFRequest ocrPdfRequest = new OCRPDFRequest(assetID, ocrOptions);
                // Call server to get the job location
                string location = PlatformAPI.CreateJob(context, ocrPdfRequest, "/operation/ocr", operation, requestID);

                // The single Asset in the poll result holds the cloud URI of the OCR output.
                string targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;

                // Blocking here means the download task has completed before the success messages
                // are logged.
                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug($"FileSource has been successfully OCRed");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                // Any InvalidOperationException from the chain of calls becomes an SDKException,
                // with the original kept as its inner exception.
                throw new SDKException("Unexpected error while ocr pdf operation", ioe);
            }
        }
    }
}
