using System;
using System.Collections.Generic;
using System.IO;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.enums;
using Adobe.PDFServicesSDK.core.input;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.service;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.io;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options;

namespace Adobe.PDFServicesSDK.pdfops
{
    /// <summary>
    /// Represents an operation to insert pages to another PDF
    /// </summary>
    public class InsertPagesOperation : IOperation<FileRef>
    {
        /// <summary>
        /// Each operation class keeps its own logger so errors are attributed to the operation that
        /// raised them.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<InsertPagesOperation>();

        /// <summary>
        /// Input and inserted files are both checked against this set; only the "pdf" format is
        /// accepted.
        /// </summary>
        private static readonly HashSet<string> SupportedFileFormats = new HashSet<string>(new List<string>()
            {
                "pdf"
            });
        
        private static readonly string PdfFileExtension = "pdf";

        /// <summary>
        /// Exposes the accepted source format as a media type; the private constructor limits
        /// instances to the static PDF field.
        /// </summary>
        public class SupportedSourceFormat : IMediaType
        {
            /// <summary>
            ///     pdf
            /// </summary>
            public static SupportedSourceFormat PDF = new SupportedSourceFormat("pdf");

            private readonly string format;

            /// <param name="format"> as supported </param>
            private SupportedSourceFormat(string format)
            {
                this.format = format;
            }

            public string GetMediaType()
            {
                return MimeTypesMap.GetMimeType(format);
            }
        }

        /// <summary>
        /// Set only after the service call returns, so a call that throws leaves the instance able
        /// to run again.
        /// </summary>
        private bool isOperationExecutedOnce;

        /// <summary>
        ///     The base source File wherein pages must be inserted
        /// </summary>
        private FileRefImpl baseSourceFileRef;

        /// <summary>
        ///     Represents a list of PDFs that need to be inserted
        /// </summary>
        private SortedDictionary<int, List<CombineOperationInput>> filesToInsert;

        private InsertPagesOperation()
        {
            // Starts empty; an operation with no files added still reaches validation with an
            // empty map rather than null.
            this.filesToInsert = new SortedDictionary<int, List<CombineOperationInput>>();
        }

        /// <summary>
        /// Creates a new instance of Insert pages operation with no File Ref and inputs set. <br></br> File Ref can be set using
        /// {{@link #SetBaseInput(FileRef)}} .<br></br>
        /// </summary>
        /// <returns></returns>
        public static InsertPagesOperation CreateNew()
        {
            return new InsertPagesOperation();
        }

        /// <summary>
        /// Sets the base pdf input into which pages are to be inserted.
        /// </summary>
        /// <param name="baseSourceFileRef"></param>
        public void SetBaseInput(FileRef baseSourceFileRef)
        {
            ObjectUtil.RequireNonNull(baseSourceFileRef, "No input was set for the operation");
            // The cast assumes every FileRef passed in is a FileRefImpl; any other implementation
            // throws InvalidCastException here.
            this.baseSourceFileRef = (FileRefImpl) baseSourceFileRef;
        }

        /// <summary>
        /// Adds File References that are to be inserted at a page.
        /// </summary>
        /// <param name="inputFile">         FileRef that has to be inserted </param>
        /// <param name="pageRanges">        Page Ranges present in File that has to be inserted </param>
        /// <param name="basePage">          Page number at which file has to be inserted </param>
        public void AddPagesToInsertAt(FileRef inputFile, PageRanges pageRanges, int basePage)
        {
            ObjectUtil.RequireNonNull(inputFile, "File to be inserted can not be null");
            ObjectUtil.RequireNonNull(pageRanges, "Page ranges can not be null");

            // The FileRef is cast to FileRefImpl, so inputs must come from the FileRef factory
            // methods.
            CombineOperationInput combineOperationInput =
                new CombineOperationInput((FileRefImpl) inputFile, pageRanges);
            // The page number is stored as given; it is not range checked here.
            UpdateFilesToInsert(basePage, combineOperationInput);
        }

        /// <summary>
        /// Adds File References that are to be inserted at a page.
        /// </summary>
        /// <param name="inputFile">         FileRef that has to be inserted </param>
        /// <param name="basePage">          Page number at which file has to be inserted </param>
        public void AddPagesToInsertAt(FileRef inputFile, int basePage)
        {
            // With no ranges given, every page of the inserted file is used.
            PageRanges pageRanges = new PageRanges();
            pageRanges.AddAll();
            AddPagesToInsertAt(inputFile, pageRanges, basePage);
        }

        /// <summary>
        /// Executes the operation. Before executing the operation. Please note that a while executing this operation current
        /// thread might get blocked for indefinte time based on your requests queue.
        /// </summary>
        /// <param name="context">
        /// The execution context containing the client configuration and OAuth credentials. For more information on how to set
        /// up Execution Context, refer <see cref="ExecutionContext" />
        /// </param>
        /// <returns>
        /// A <see cref="FileRef" /> to the output pdf.
        /// </returns>
        public FileRef Execute(ExecutionContext context)
        {
            // The reuse check runs before anything else, so a second call fails before any
            // validation or service request.
            this.ValidateOperationExecution();
            var contextImpl = (InternalExecutionContext) context;
            Validate(contextImpl);

            string operationName = GetType().Name;
            // A random file name under the temp folder keeps concurrent operations from writing to
            // the same output path.
            string tempOutputFilePath =
                FilePathUtil.GetTempDestinationFilePath(
                    FilePathUtil.GetRandomTargetFileName(MimeTypesMap.GetExtension(PdfFileExtension)));
            
            // This call may block the current thread for as long as the request stays queued.
            InsertPagesService.InsertPages(contextImpl, baseSourceFileRef, filesToInsert, operationName, tempOutputFilePath);

            // The instance is marked used only after the output file has been written.
            MarkOperationCompleted();
            var fileRef = (FileRefImpl) FileRef.CreateFromLocalFile(tempOutputFilePath);
            // Flags the file as produced by an operation rather than supplied by the caller.
            fileRef.IsOperationFile = true;
            return fileRef;
        }

        private void Validate(InternalExecutionContext context)
        {
            ValidationUtil.ValidateClientContext(context);
            ValidationUtil.ValidateInput(baseSourceFileRef, SupportedFileFormats);
            // Every file queued for insertion must also be a supported format, not just the base
            // file.
            ValidationUtil.ValidateInsertFilesInputs(SupportedFileFormats, filesToInsert);
        }

        private void ValidateOperationExecution()
        {
            if (isOperationExecutedOnce)
            {
                Logger.Error("Operation instance must only be invoked once");
                throw new InvalidOperationException("Operation instance must not be reused, can only be invoked once");
            }
        }

        private void MarkOperationCompleted()
        {
            this.isOperationExecutedOnce = true;
        }

        /// <summary>
        /// Updates files to be inserted mapping. Adds the file to be inserted at a particular page number to files to be
        /// inserted mapping.
        /// </summary>
        /// <param name="index"></param>
        /// <param name="combineOperationInput"></param>
        private void UpdateFilesToInsert(int index, CombineOperationInput combineOperationInput)
        {
            if (filesToInsert.TryGetValue(index, out var inputs))
            {
                inputs.Add(combineOperationInput);
            }
            else
            {
                var inputList = new List<CombineOperationInput>();
                inputList.Add(combineOperationInput);
                filesToInsert.Add(index, inputList);
            }
        }
    }
}
