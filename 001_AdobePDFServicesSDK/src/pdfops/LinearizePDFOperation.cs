using System;
using System.Collections.Generic;
using System.Linq;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.enums;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.service;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.io;
using Adobe.PDFServicesSDK.Logging;
using Newtonsoft.Json;

namespace Adobe.PDFServicesSDK.pdfops
{
    /// <summary>
    /// Represents a linearize operation that linearizes and optimizes PDF document.
    /// Linearized pdf files can be viewed instantly, even before the entire file is downloaded.
    /// Pages are downloaded from a server on user request, rather than the entire file at once.
    /// Linearization causes the PDF to be optimized for page-at-a-time downloading. Optimization makes
    /// pdf files smaller by streamlining fonts and removing duplicated imagery and fonts.
    /// Pdf can be successfully optimized if its pdf version is 1.3 and above and pdf is not already linearized.
    /// If pdf version is below 1.3, this operation will perform linearization only.
    /// For linearization an already linearized pdf operation will result in an exception.
    /// </summary>
    public class LinearizePDFOperation : IOperation<FileRef>
    {
        /// <summary>
        /// Logger used to record reuse of an already executed instance.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<LinearizePDFOperation>();

        /// <summary>
        /// Only PDF input is accepted for linearization.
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
        /// Stays false if the service call throws, so a failed run can be retried on the same
        /// instance.
        /// </summary>
        private bool isOperationExecutedOnce;

        private FileRefImpl sourceFileRef;

        private LinearizePDFOperation()
        {
        }

        /// <returns>
        ///   Operation instance of {<see cref="LinearizePDFOperation"/>} to be executed once
        /// </returns>
        public static LinearizePDFOperation CreateNew()
        {
            return new LinearizePDFOperation();
        }

        /// <summary>
        /// Sets the pdf input file reference that has to be linearized and optimized.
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
        /// Execute the operation. Before executing the operation. Please note that a while executing this operation current
        /// thread might get blocked for indefinte time based on your requests queue.
        /// </summary>
        /// <param name="context">
        /// The execution context containing the client configuration and OAuth credentials. For more information on how to set
        /// up Execution Context, refer <see cref="ExecutionContext" />
        /// </param>
        /// <returns>
        /// A <see cref="FileRef" /> Reference to a linearized and optimized pdf.
        /// </returns>
        public FileRef Execute(ExecutionContext context)
        {
            // Checked first so a reused instance fails before the context cast or validation.
            this.ValidateOperationExecution();
            var contextImpl = (InternalExecutionContext) context;
            Validate(contextImpl);

            string operationName = GetType().Name;
            // A random temp file name keeps parallel operations from overwriting each other's
            // output.
            string tempOutputFilePath =
                FilePathUtil.GetTempDestinationFilePath(
                    FilePathUtil.GetRandomTargetFileName(MimeTypesMap.GetExtension(PdfFileExtension)));
            // This call may block until the queued request finishes; an already linearized input
            // surfaces as an exception from here.
            LinearizePDFService.LinearizePDF(contextImpl, sourceFileRef, operationName, tempOutputFilePath);

            // Marked only after success, so an exception above leaves the instance reusable.
            MarkOperationCompleted();
            var fileRef = (FileRefImpl) FileRef.CreateFromLocalFile(tempOutputFilePath);
            // Marks the result as operation output rather than a caller-supplied file.
            fileRef.IsOperationFile = true;
            return fileRef;
        }

        private void Validate(InternalExecutionContext context)
        {
            ValidationUtil.ValidateClientContext(context);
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
