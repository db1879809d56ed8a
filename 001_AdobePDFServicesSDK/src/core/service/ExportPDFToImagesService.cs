/*
 * Turns a PDF into images through the remote service. The file is uploaded and a job is created at
 * the pdftoimages endpoint. The polled result lists several assets. One temporary path is
 * generated for each asset and appended to the caller's list, and all assets are then downloaded
 * with that list. The caller therefore receives the output paths through its own list when the
 * method returns.
 */
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.exportPDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.exportpdftoimages;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Adobe.PDFServicesSDK.core.service
{
    public class ExportPDFToImagesService
    {
        private static readonly ILog Logger = LogProvider.For<ExportPDFToImagesService>();

        /// <summary>
        /// Converts each page of a PDF file to an image.
        /// </summary>
        /// <param name="context">Internal context</param>
        /// <param name="sourceFileRef">Source input file reference</param>
        /// <param name="targetFormat">Target file format</param>
        public static void ExportPDFToImages(InternalExecutionContext context, FileRefImpl sourceFileRef, ExportPDFToImagesTargetFormat targetFormat, ExportPDFToImagesOutputType outputType, string operation, List<string> temporaryDestinationPaths)
        {
            Logger.Info("All validations successfully done. Beginning Export PDF To Images Operation execution");
            int startTime = Environment.TickCount;
            // Shared by the upload, job creation, polling and download, and printed in the success
            // log.
            string requestID = Guid.NewGuid().ToString();
            string outputExtension = GetExtension(outputType, targetFormat);
            try
            {
                string assetID = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID).GetAwaiter().GetResult()[0];

                ExportPDFToImagesRequest exportPDFToImagesRequest = new ExportPDFToImagesRequest(assetID, targetFormat, outputType);

                string location = PlatformAPI.CreateJob(context, exportPDFToImagesRequest, "/operation/pdftoimages", operation, requestID);

                // Unlike the single-output services, this reads the whole Assets collection and
                // keeps the service's order for the download call below.
                List<string> targetCloudURIList = PlatformAPI.StatusPoll(context, location, requestID).Assets.Select(asset => asset.CloudUri).ToList();

                for (int i = 0; i < targetCloudURIList.Count; i++)
                {
                    string outputFilePath = FilePathUtil.GetTempDestinationFilePath(FilePathUtil.GetRandomTargetFileName(MimeTypesMap.GetExtension(outputExtension)));
                    // Appending changes the caller's list, which is then passed to the download in
                    // the same order as the URI list.
                    temporaryDestinationPaths.Add(outputFilePath);
                    Console.WriteLine(outputFilePath);
                }
                // Blocking here means the download task has completed before the success messages
                // are logged and the method returns.
                StorageService.DownloadAssets(context, targetCloudURIList, temporaryDestinationPaths, requestID).GetAwaiter().GetResult();

                Logger.Debug("FileSource has been successfully converted to " + outputExtension);
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while export pdf operation", ioe);
            }
        }

        /// <summary>
        /// An archive output overrides the image format. ZIP_OF_IMAGES gives "zip", while a null or
        /// any other output type gives targetFormat.ToString(). As a result, the temporary file
        /// names carry the archive extension in the first case and the image format's in the
        /// second.
        /// </summary>
        private static string GetExtension(ExportPDFToImagesOutputType outputType, ExportPDFToImagesTargetFormat targetFormat)
        {
            if (outputType != null && outputType == ExportPDFToImagesOutputType.ZIP_OF_IMAGES)
            {
                return "zip";   
            }
            else
            {
                return targetFormat.ToString();
            }
        }
    }
}
