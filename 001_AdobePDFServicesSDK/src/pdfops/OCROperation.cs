using System;
using System.Collections.Generic;
using System.IO;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.enums;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.service;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.io;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.ocr;
using Newtonsoft.Json;

namespace Adobe.PDFServicesSDK.pdfops
{
    /// <summary>
    /// Represents an OCR operation that recognises text in images or scanned documents and makes them searchable.
    /// It also converts scanned PDFs into machine readable PDFs. One can select multiple locales to optimize OCR for various
    /// languages.
    /// Currently OCR supports only those PDFs as input in which no fonts are embedded and do not have existing text content.
    /// </summary>
    public class OCROperation : IOperation<FileRef>
    {
        /// <summary>
        /// Logger used to record reuse of an already executed instance.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<OCROperation>();

        /// <summary>
        /// OCR accepts PDF input only.
        /// </summary>
        private static readonly HashSet<string> SupportedFileFormats = new HashSet<string>(new List<string>()
            {
                "pdf"
            });
        
        private static readonly string PdfFileExtension = "pdf";

        /// <summary>
        /// Exposes the accepted source format as a media type; only the static PDF instance can
        /// exist.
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
        /// Stays false if the service throws, so a failed run can be retried on the same instance.
        /// </summary>
        private bool isOperationExecutedOnce;
        private FileRefImpl sourceFileRef;
        /// <summary>
        /// May stay null; it is passed to the service as is, and Validate does not check it.
        /// </summary>
        private OCROptions ocrOptions;

        private OCROperation()
        {
        }

        /// <summary>
        /// Creates a new instance of OCR operation with no File Ref and options set. <br></br> File Ref can be set using
        /// {{@link #SetInput(FileRef) )}} .<br></br>
        /// OCR options can be set using {{@link #SetOptions(OCROptions)}}
        /// </summary>
        /// <returns>
        ///   Operation instance of {<see cref="OCROperation"/>} to be executed once
        /// </returns>
        public static OCROperation CreateNew()
        {
            return new OCROperation();
        }

        /// <summary>
        /// Sets the pdf input file reference which has to be made searchable/recognized using OCR
        /// </summary>
        /// <param name="sourceFileRef"></param>
        public void SetInput(FileRef sourceFileRef)
        {
            ObjectUtil.RequireNonNull(sourceFileRef, "No input was set for the operation");
            // Inputs not created through the FileRef factories fail this cast with
            // InvalidCastException.
            this.sourceFileRef = (FileRefImpl) sourceFileRef;
        }

        /// <summary>
        /// Sets the ocr options to indicate target locales based on which ocr operation is performed
        /// </summary>
        /// <param name="ocrOptions"></param>
        public void SetOptions(OCROptions ocrOptions)
        {
            // Null is accepted and replaces any options set earlier.
            this.ocrOptions = ocrOptions;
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
        /// A <see cref="FileRef" /> Reference to the OCR recognized pdf.
        /// </returns>
        public FileRef Execute(ExecutionContext context)
        {
            // Checked first so a reused instance fails before validation or any request.
            this.ValidateOperationExecution();
            var contextImpl = (InternalExecutionContext) context;
            Validate(contextImpl);

            string operationName = GetType().Name;
            // A random temp file name keeps concurrent operations from sharing an output path.
            string tempOutputFilePath =
                FilePathUtil.GetTempDestinationFilePath(
                    FilePathUtil.GetRandomTargetFileName(MimeTypesMap.GetExtension(PdfFileExtension)));
            // This call may block until the queued request completes.
            OCRService.PerformOCROnPDF(contextImpl, sourceFileRef, ocrOptions, operationName, tempOutputFilePath);

            // Marked only after the service call returns without throwing.
            MarkOperationCompleted();
            var fileRef = (FileRefImpl) FileRef.CreateFromLocalFile(tempOutputFilePath);
            // Marks the result as operation output rather than a caller-supplied file.
            fileRef.IsOperationFile = true;
            return fileRef;
        }
        
        private void Validate(InternalExecutionContext context)
        {
            ValidationUtil.ValidateClientContext(context);
            // Only the context and the source file are validated; the options are not checked
            // here.
            ValidationUtil.ValidateInput(sourceFileRef, SupportedFileFormats);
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
    }
}
