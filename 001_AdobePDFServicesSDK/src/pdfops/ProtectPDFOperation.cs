using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.enums;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.service;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.io;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.protectpdf;
using Newtonsoft.Json;

namespace Adobe.PDFServicesSDK.pdfops
{
    /// <summary>
    /// Represents a protect operation that use AES-256 encryption algorithm to protect the PDF document using a password and access permissions.
    /// It allows you to set open password, permissions password and manage different rights. 
    /// 
    /// Open password restricts document opening and viewing. 
    /// Only users who enter the correct open password can view the contents of the secured PDF.
    /// 
    /// Permission password is used to restrict actions such as editing, copying of contents, annotations and form fields.
    /// Only users who enter the correct permissions password can edit the contents of the secured PDF, based on their rights.
    /// </summary>
    public class ProtectPDFOperation : IOperation<FileRef>
    {
        /// <summary>
        /// Logger used to record reuse of an already executed instance.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<ProtectPDFOperation>();

        /// <summary>
        /// Only PDF input can be protected.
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
        /// Fixed at creation and never null, since CreateNew rejects null.
        /// </summary>
        private readonly ProtectPDFOptions protectPDFOptions;

        private ProtectPDFOperation(ProtectPDFOptions protectPDFOptions)
        {
            this.protectPDFOptions = protectPDFOptions;
        }

        /// <summary>
        /// Creates a new instance of Protect operation with PDF file reference to be protected and options including password and usage permissions.<br></br>
        /// </summary>
        /// <param name="protectPDFOptions">Config containing protection password, usage permissions for users and also the algorithm to be used for  encryption.</param>
        /// <returns>
        ///   Operation instance of {<see cref="ProtectPDFOperation"/>} to be executed once
        /// </returns>
        public static ProtectPDFOperation CreateNew(ProtectPDFOptions protectPDFOptions)
        {
            // Null options are rejected at creation, before any input is set.
            ObjectUtil.RequireNonNull(protectPDFOptions, "Protect PDF options must not be null");
            return new ProtectPDFOperation(protectPDFOptions);
        }

        /// <summary>
        /// Sets the pdf input file reference to be protected.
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
        /// Executes the operation. Before executing the operation. Please note that a while executing this operation current
        /// thread might get blocked for indefinte time based on your requests queue.
        /// </summary>
        /// <param name="context">
        /// The execution context containing the client configuration and OAuth credentials. For more information on how to set
        /// up Execution Context, refer <see cref="ExecutionContext" />
        /// </param>
        /// <returns>
        /// A <see cref="FileRef" /> of password protected output PDF.
        /// </returns>
        public FileRef Execute(ExecutionContext context)
        {
            // Checked first so a reused instance fails before validation.
            this.ValidateOperationExecution();
            var contextImpl = (InternalExecutionContext) context;
            Validate(contextImpl);
            
            string operationName = GetType().Name;
            // A random temp file name keeps concurrent operations from sharing an output path.
            string tempOutputFilePath =
                FilePathUtil.GetTempDestinationFilePath(
                    FilePathUtil.GetRandomTargetFileName(MimeTypesMap.GetExtension(PdfFileExtension)));

            // This call may block until the queued request completes.
            ProtectPDFService.ProtectPDF(contextImpl, sourceFileRef, protectPDFOptions, operationName, tempOutputFilePath);

            // Marked only after the protected file has been written.
            MarkOperationCompleted();
            var fileRef = (FileRefImpl) FileRef.CreateFromLocalFile(tempOutputFilePath);
            fileRef.IsOperationFile = true;
            return fileRef;
        }

        private void Validate(InternalExecutionContext context)
        {
            ValidationUtil.ValidateClientContext(context);
            ValidationUtil.ValidateInput(sourceFileRef, SupportedFileFormats);
            // The option contents are checked here; only their non-null state was checked at
            // creation.
            ValidationUtil.ValidateProtectPDFOptions(protectPDFOptions);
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
