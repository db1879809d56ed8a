using System;
using System.Collections.Generic;
using System.IO;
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
    /// Represents a remove protection operation that removes password protection from PDF document.<br />
    /// 
    /// Open password restricts document opening and viewing.
    /// Only users who enter the correct open password can view the contents of PDF and also with permission to perform restricted operations  on PDF.
    /// 
    /// Permission password is used to restrict actions such as editing, copying of contents, annotations and form fields.
    /// Only password is validated and protection removed, the open action still require a password.
    /// </summary>
    public class RemoveProtectionOperation : IOperation<FileRef>
    {
        /// <summary>
        /// Logger used to record reuse of an already executed instance.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<RemoveProtectionOperation>();

        /// <summary>
        /// Only PDF input can be unlocked.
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
        /// Stays false if the service throws, so a retry with a corrected password can use the same
        /// instance.
        /// </summary>
        private bool isOperationExecutedOnce;

        private FileRefImpl sourceFileRef;
        /// <summary>
        /// Held as plain text in memory until the instance is released.
        /// </summary>
        private String password;

        private RemoveProtectionOperation()
        {
        }

        /// <summary>
        /// Creates a new instance of Remove Protection operation. This operation takes a password protected PDF and unlocks the PDF document.
        /// PDF File Reference to be unlocked and the password must be set.<br />
        /// </summary>
        /// <returns>
        ///   Operation instance of {<see cref="RemoveProtectionOperation"/>} to be executed once
        /// </returns>
        public static RemoveProtectionOperation CreateNew()
        {
            return new RemoveProtectionOperation();
        }

        /// <summary>
        /// Sets the pdf input file reference to be unlocked.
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
        /// Sets the password to unlock password protected pdf.
        /// </summary>
        /// <param name="password"></param>
        public void SetPassword(string password)
        {
            // Stored unchecked; null or empty values are handled by validation at Execute.
            this.password = password;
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
        /// A <see cref="FileRef" /> of unlocked output PDF.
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
            RemoveProtectionService.RemoveProtection(contextImpl, sourceFileRef, password, operationName,
                tempOutputFilePath);

            // Marked only after the unlocked file has been written.
            MarkOperationCompleted();
            var fileRef = (FileRefImpl) FileRef.CreateFromLocalFile(tempOutputFilePath);
            fileRef.IsOperationFile = true;
            return fileRef;
        }

        private void Validate(InternalExecutionContext context)
        {
            ValidationUtil.ValidateClientContext(context);
            ValidationUtil.ValidateInput(sourceFileRef, SupportedFileFormats);
            // The password is checked only now, so a missing password fails at Execute rather than
            // at SetPassword.
            ValidationUtil.ValidatePasswordToRemoveProtection(password);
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
