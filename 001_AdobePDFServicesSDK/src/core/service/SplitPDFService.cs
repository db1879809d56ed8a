/*
 * Splits one PDF into several files through a remote job described by page ranges, a page count or
 * a file count, all passed on unchanged. After polling, it creates one temporary file path per
 * returned asset, appends the paths to the caller's list, and downloads each asset to the path at
 * the same index. The caller therefore learns the output locations through the list it passed in.
 * Exceptions are mapped as in the other operation services.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.extractPDF;
using Adobe.PDFServicesSDK.core.dto.request.splitPDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.options;
using Adobe.PDFServicesSDK.core.storage;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Newtonsoft.Json;

namespace Adobe.PDFServicesSDK.core.service
{
    public class SplitPDFService
    {
        private static readonly ILog Logger = LogProvider.For<SplitPDFService>();

        public static void SplitPDF(InternalExecutionContext context, FileRefImpl sourceFileRef, PageRanges pageRanges, int pageCount, int fileCount,
            string operation, List<string> temporaryDestinationPaths)
        {
            Logger.Info("Beginning Split PDF operation execution on the input file");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            try
            {
                var inputAssetIds = StorageService.UploadAssets(context, new List<FileRefImpl>() { sourceFileRef }, requestID)
                    .GetAwaiter().GetResult();
                var splitPDFRequest = new SplitPDFRequest(inputAssetIds[0], pageRanges, pageCount, fileCount);
                var jobID = PlatformAPI.CreateJob(context, splitPDFRequest,
                    "/operation/splitpdf",
                    operation, requestID);
                var jobResult = PlatformAPI.StatusPoll(context, jobID, requestID);
                // The order of Assets decides which temporary path each piece is written to.
                List<string> resultPDFURLs = jobResult.Assets.Select(asset => asset.CloudUri).ToList();
                // Paths are appended, not assigned, so the list must start empty for path i to
                // line up with result i; a list already holding one path would send result 0 to
                // that path.
                for(int i = 0; i < resultPDFURLs.Count; i++)
                {
                    var outputFilename = FilePathUtil.GetTempDestinationFilePath(
                            FilePathUtil.GetRandomTargetFileName(MimeTypesMap.GetExtension("pdf")));
                    temporaryDestinationPaths.Add(outputFilename);
                    Console.WriteLine(outputFilename);
                }

                // Downloads run over the destination paths and match them to the URIs by index.
                StorageService.DownloadAssets(context, resultPDFURLs, temporaryDestinationPaths,
                    requestID).GetAwaiter().GetResult();
                Logger.Debug("File has been successfully Split");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, " +
                             $"Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException e)
            {
                throw new ServiceApiException(e.Message, e.RequestId, e.StatusCode, e.ErrorCode);
            }
            catch (InvalidOperationException e)
            {
                throw new SDKException("Unexpected error while performing Split PDF operation", e);
            }

        }
    }
}
