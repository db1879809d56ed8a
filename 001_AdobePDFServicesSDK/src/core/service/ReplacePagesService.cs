/*
 * Turns a page-replacement request into a combine request: the base document is cut into the
 * stretches of pages that stay, the replacement files are placed between them, and all pieces are
 * combined in order. GetFilesToReplace builds two parallel lists, file references and page ranges,
 * whose positions must stay aligned. ReplacePages uploads the files, pairs each returned asset ID
 * with its range, and hands the list to Execute from CombinePDFService. Errors are mapped the same
 * way as in the other operation services.
 */
using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.core.dto.request.combinePDF;
using Adobe.PDFServicesSDK.core.dto.request.extractPDF;
using Adobe.PDFServicesSDK.core.dto.request.pageManipulation.rotatePages;
using Adobe.PDFServicesSDK.core.dto.request.splitPDF;
using Adobe.PDFServicesSDK.core.dto.request.storage;
using Adobe.PDFServicesSDK.core.dto.response.storage;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.http;
using Adobe.PDFServicesSDK.core.input;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.core.storage;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.options;
using Adobe.PDFServicesSDK.core.dto.request.pageManipulation;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.extractpdf;
using System.Linq;

namespace Adobe.PDFServicesSDK.core.service
{
    public class ReplacePagesService : CombinePDFService
    {
        private static readonly ILog Logger = LogProvider.For<ReplacePagesService>();
		
        /// <summary>
        /// Holds the two parallel lists; entry i of FileRefList is combined using entry i of
        /// PageRanges.
        /// </summary>
        private class ReplaceFilesInput
        {
            private List<FileRefImpl> fileRefList;
            private List<PageRanges> pageRanges;

            public ReplaceFilesInput(List<FileRefImpl> fileRefList, List<PageRanges> pageRanges)
            {
                this.fileRefList = fileRefList;
                this.pageRanges = pageRanges;
            }

            public List<FileRefImpl> FileRefList
            {
                get { return fileRefList; }
            }

            public List<PageRanges> PageRanges
            {
                get { return pageRanges; }
            }
        }

        /// <summary>
        /// Walks replacements in ascending key order, each key being a base page that is dropped
        /// and where the replacement goes. For keys 3 and 5 the result is base pages 1-2,
        /// replacement A, base page 4, replacement B, then base pages 6 to the end.
        /// </summary>
        private static ReplaceFilesInput GetFilesToReplace(FileRefImpl baseFileRef,
            SortedDictionary<int, CombineOperationInput> filesToReplace)
        {
            List<FileRefImpl> fileRefList = new List<FileRefImpl>();
            List<PageRanges> pageRanges = new List<PageRanges>();
            int startPageNumber = 1;
            foreach (KeyValuePair<int, CombineOperationInput> entry in filesToReplace)
            {
                // When the key equals the next kept page, no base pages lie in between, so no base
                // piece is added; key 1 puts its replacement first.
                if (entry.Key != startPageNumber)
                {
                    // Each middle base piece gets its own copy so the base content can be uploaded
                    // several times; GetCopy also resets the base's own stream.
                    fileRefList.Add(baseFileRef.GetCopy());
                    PageRanges pageRange = new PageRanges();
                    pageRange.AddRange(startPageNumber, entry.Key - 1);
                    pageRanges.Add(pageRange);
                }

                fileRefList.Add(entry.Value.SourceFileRef);
                pageRanges.Add(entry.Value.PageRanges);

                // Exactly one base page, the key, is skipped per replacement; the next kept
                // stretch starts right after it.
                startPageNumber = entry.Key + 1;
            }

            // The original base reference, not a copy, supplies the tail from startPageNumber
            // onward; with no replacements this is the whole document from page 1.
            fileRefList.Add(baseFileRef);
            PageRanges lastpageRange = new PageRanges();
            lastpageRange.AddAllFrom(startPageNumber);
            pageRanges.Add(lastpageRange);

            return new ReplaceFilesInput(fileRefList, pageRanges);
        }

        public static void ReplacePages(InternalExecutionContext context, FileRefImpl baseFileRef,
            SortedDictionary<int, CombineOperationInput> filesToReplace, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Beginning Replace Pages operation execution on the input file");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            try
            {
                var inputFileRefAndPageRanges = GetFilesToReplace(baseFileRef, filesToReplace);
                var assetIDs = StorageService
                    .UploadAssets(context, inputFileRefAndPageRanges.FileRefList, requestID).GetAwaiter().GetResult();
                List<CombinePDFAsset> combinePDFAssetList = new List<CombinePDFAsset>();
                // Zip pairs ranges with asset IDs by position, which depends on UploadAssets
                // returning IDs in the order of the file list.
                foreach (var pageRangeAndAsset in
                         inputFileRefAndPageRanges.PageRanges.Zip(assetIDs, (pageRange, assetID) =>
                             new { PageRange = pageRange, AssetID = assetID }))
                {
                    var inputAsset = pageRangeAndAsset.AssetID;
                    var pageRanges = pageRangeAndAsset.PageRange.Ranges;
                    CombinePDFAsset combinePdfAsset = new CombinePDFAsset(inputAsset, pageRanges);
                    combinePDFAssetList.Add(combinePdfAsset);
                }

                // Execute receives the ordered asset list together with the temporary destination
                // path.
                Execute(context, combinePDFAssetList, operation, requestID, temporaryDestinationPath);
                Logger.Debug("FileSource has been successfully updated with the pages to replace with.");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, " +
                             $"Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException e)
            {
                throw new ServiceApiException(e.Message, e.RequestId, e.StatusCode, e.ErrorCode);
            }
            catch (InvalidOperationException e)
            {
                throw new SDKException("Unexpected error while performing Replace Pages operation", e);
            }
        }
    }
}
