using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.core.dto.request.combinePDF;
using Adobe.PDFServicesSDK.core.exception;
using Adobe.PDFServicesSDK.core.input;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Adobe.PDFServicesSDK.core.service
{
    /// <summary>
    /// Implements page insertion as a combine job: the base file is split around each insert point
    /// and the inserted files are placed between the pieces.
    /// </summary>
    public class InsertPagesService : CombinePDFService
    {

        private static readonly ILog Logger = LogProvider.For<InsertPagesService>();

        /// <summary>
        /// Parallel lists: the file at index i contributes the page ranges at index i.
        /// </summary>
        class InsertFilesInput
        {
            private List<FileRefImpl> fileRefList;
            private List<PageRanges> pageRanges;

            public InsertFilesInput(List<FileRefImpl> fileRefList, List<PageRanges> pageRanges)
            {
                this.fileRefList = fileRefList;
                this.pageRanges = pageRanges;
            }

            public List<FileRefImpl> FileRefList
            {
                get
                {
                    return this.fileRefList;
                }
            }

            public List<PageRanges> PageRanges
            {
                get
                {
                    return this.pageRanges;
                }
            }
        }

        /// <summary>
        /// Method to transform the insert files operation inputs to combine operation inputs
        /// </summary>
        /// <param name="baseFileRef">FileRef of the base file</param>
        /// <param name="filesToInsert">SortedDictionary where Key is the base insert page range and the value is the list of files to be inserted at the given insert page range</param>
        /// <returns>Internal combine file input to perform insert pages operation</returns>
        private static InsertFilesInput GetFilesToInsert(FileRefImpl baseFileRef, SortedDictionary<int, List<CombineOperationInput>> filesToInsert)
        {
            // Walks insert points in ascending key order (SortedDictionary), splitting the base
            // file at each. Example: inserts at 3 and 7 give base 1-2, inserted files, base 3-6,
            // inserted files, base 7 to end.
            List<FileRefImpl> fileRefList = new List<FileRefImpl>();
            List<PageRanges> pageRanges = new List<PageRanges>();
            // First base page not yet emitted; base pages are 1-based.
            int previousInsertIndex = 1;
            foreach (KeyValuePair<int, List<CombineOperationInput>> entry in filesToInsert)
            {
                //Create Page Ranges to add pages from base file, only in case if the insertion is not at the starting index
                if (entry.Key != 1)
                {
                    // Each base segment gets its own copy of the file ref so it uploads as a
                    // separate asset matching its own page range.
                    fileRefList.Add(baseFileRef.GetCopy());
                    PageRanges basePageRange = new PageRanges();
                    // Takes base pages from the last insert point up to the page before this one.
                    basePageRange.AddRange(previousInsertIndex, entry.Key - 1);
                    pageRanges.Add(basePageRange);
                    previousInsertIndex = entry.Key;
                }

                //Create Page Ranges to add pages from file to be inserted
                foreach (CombineOperationInput input in entry.Value)
                {
                    // Files inserted at the same point keep the list order they were given in.
                    fileRefList.Add(input.SourceFileRef);
                    pageRanges.Add(input.PageRanges);
                }
            }

            //Create Page Ranges to add remaining pages from base file
            fileRefList.Add(baseFileRef);
            // The tail of the base file from the last insert point onward always ends the
            // sequence; with no inserts this is the whole base file.
            PageRanges basePageRanges = new PageRanges();
            basePageRanges.AddAllFrom(previousInsertIndex);
            pageRanges.Add(basePageRanges);

            return new InsertFilesInput(fileRefList, pageRanges);
        }

        /// <summary>
        /// Method to insert pages at given index of the base file.
        /// </summary>
        /// <param name="baseFileRef">FileRef of the base file</param>
        /// <param name="filesToInsert">SortedDictionary where Key is the base insert page range and the value is the list of files to be inserted at the given insert page range</param>
        /// <param name="operation">Fully qualified name of the worker class</param>
        /// <param name="temporaryDestinationPath">Path to store the resultant file</param>
        public static void InsertPages(InternalExecutionContext context, FileRefImpl baseFileRef, SortedDictionary<int, List<CombineOperationInput>> filesToInsert, string operation, string temporaryDestinationPath)
        {
            Logger.Info("Beginning Insert Pages operation execution on the input file");
            int startTime = Environment.TickCount;
            string requestID = Guid.NewGuid().ToString();
            try
            {
                // Builds the combine inputs before any upload so file refs and page ranges line up
                // by index.
                InsertFilesInput insertFilesInput = GetFilesToInsert(baseFileRef, filesToInsert);

                //Adding files to platform
                IList<string> assetIDs = StorageService.UploadAssets(context, insertFilesInput.FileRefList, requestID).GetAwaiter().GetResult();

                //Create pageRanges to be sent to service from CombineOperationInput
                List<CombinePDFAsset> combineFileInputList = new List<CombinePDFAsset>();

                // Zip pairs each page range with the asset ID uploaded at the same index; this
                // relies on UploadAssets returning IDs in input order.
                foreach (var asset in insertFilesInput.PageRanges.Zip(assetIDs, (pageRange, assetID) => new { PageRange = pageRange, AssetID = assetID }))
                {
                    string assetID = asset.AssetID;
                    List<PageRange> pageRanges = asset.PageRange.Ranges;
                    CombinePDFAsset combinePDFAsset = new CombinePDFAsset(assetID, pageRanges);
                    combineFileInputList.Add(combinePDFAsset);
                }
                // The combine job reuses this operation's request ID and writes to the temporary
                // path.
                CombinePDFService.Execute(context, combineFileInputList, operation, requestID, temporaryDestinationPath);

                Logger.Debug("FileSource has been successfully updated with the pages to insert.");
                Logger.Debug($"Operation Success Info - Request ID: {requestID}, Latency(ms): {Environment.TickCount - startTime}");
            }
            catch (UnauthorizedRequestException uare)
            {
                // Unauthorized responses surface as ServiceApiException with request ID, status
                // code and error code kept.
                throw new ServiceApiException(uare.Message, uare.RequestId, uare.StatusCode, uare.ErrorCode);
            }
            catch (InvalidOperationException ioe)
            {
                throw new SDKException("Unexpected error while performing Insert Pages operation", ioe);
            }
        }

    }
}
