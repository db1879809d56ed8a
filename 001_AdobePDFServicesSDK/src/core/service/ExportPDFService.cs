/*
 * Converts one PDF to another format through the remote service. The file is uploaded, and its
 * asset ID is sent with the target format and options to the export endpoint. The returned job
 * location is passed to status polling, and the single result asset is downloaded to the temporary
 * path. All four calls block in order and share one request ID.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.exportPDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.exportpdf;
using System;
using System.Collections.Generic;

namespace Adobe.PDFServicesSDK.core.service
{
    public class ExportPDFService
    {
        private static readonly ILog Logger = LogProvider.For<ExportPDFService>();

        /// <summary>
        /// Converts pdf to given target format. 
        /// </summary>
        /// <param name="context">Internal context</param>
        /// <param name="sourceFileRef">Source input file reference</param>
        /// <param name="exportPDFTargetFormat">Target file format</param>
        /// <param name="exportPDFOptions">Export pdf options</param>
        public static void ExportPDF(InternalExecutionContext context, FileRefImpl sourceFileRef, ExportPDFTargetFormat exportPDFTargetFormat, ExportPDFOptions exportPDFOptions, string operation, string temporaryDestinationPath)
        {
            int startTime = Environment.TickCount;
            // The enum's string form is used only in log messages; the request receives the enum
            // value itself.
            string targetFormat = exportPDFTargetFormat.ToString();
            string requestID = Guid.NewGuid().ToString();
            Logger.Info($"Exporting a pdf to format {targetFormat} from {sourceFileRef} ");
            try
            {
                // Blocking with GetAwaiter().GetResult() surfaces the upload's own exception, not
                // an AggregateException, so the typed catch clauses below still apply.
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];

                ExportPDFRequest exportPDFRequest = new ExportPDFRequest(assetID, exportPDFTargetFormat, exportPDFOptions);

                string location = PlatformAPI.CreateJob(context, exportPDFRequest, "/operation/exportpdf", operation, requestID);

                string targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;

                StorageService.DownloadAssets(context, new List<string> { targetCloudURI }, new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
                Logger.Debug("FileSource has been successfully converted to " + targetFormat);
                // TickCount is in milliseconds, so the difference from startTime is the elapsed
                // time of the whole call.
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                // The unauthorized failure's status code, error code and request ID carry over;
                // exceptions of other types propagate as they are, except
                // InvalidOperationException.
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while export pdf operation", ioe);
            }
        }
    }
}
