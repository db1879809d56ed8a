/*
 * Reads the properties of one PDF through the remote service and returns them instead of writing a
 * file. The file is uploaded, and a request with its asset ID and the options is posted to the
 * pdfproperties endpoint. The Metadata of the polled job result is then turned into a
 * PDFProperties object. There is no download step, so no temporary path is taken.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.pdfProperties;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.io.pdfproperties;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.pdfproperties;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    public class PDFPropertiesService
    {
        private static readonly ILog Logger = LogProvider.For<PDFPropertiesService>();

        /// <summary>
        /// Get the properties and configuration information of the PDF document
        /// </summary>
        /// <param name="context">Internal context</param>
        /// <param name="sourceFileRef">Source input file reference</param>
        /// <param name="pdfPropertiesOptions">Options specific to PDF properties service</param>
        /// <returns>Properties and configuration information of the PDF document</returns>
        public static PDFProperties GetPDFProperties(InternalExecutionContext context, FileRefImpl sourceFileRef, PDFPropertiesOptions pdfPropertiesOptions, string operation)
        {
            Logger.Info("All validations successfully done. Beginning PDFProperties operation execution");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();

            try
            {
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];

                PDFPropertiesRequest PDFPropertiesRequest = new PDFPropertiesRequest(assetID, pdfPropertiesOptions);

                string location = PlatformAPI.CreateJob(context, PDFPropertiesRequest, "/operation/pdfproperties", operation, requestID);

                // The result comes from the Metadata in the poll response, not from an asset, so
                // nothing is fetched from storage.
                PDFProperties response = PDFProperties.CreateFrom(PlatformAPI.StatusPoll(context, location, requestID).Metadata);
                Logger.Info("Operation successfully completed.");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
                // The value is returned inside the try, after logging, so the latency log covers
                // only upload, job creation and polling.
                return response;
            }
            catch (UnauthorizedRequestException uare)
            {
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                // Only UnauthorizedRequestException and InvalidOperationException are translated;
                // other exceptions pass through, and no value is returned on any failure.
                throw new SDKException("Unexpected error while PDF metadata operation", ioe);
            }
        }
    }
}
