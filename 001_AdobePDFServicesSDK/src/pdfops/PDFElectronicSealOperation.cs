using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices.ComTypes;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.enums;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.service;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.io;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.electronicseal;

namespace Adobe.PDFServicesSDK.pdfops
{
    /// <summary>
    ///     Represents a PDF Electronic Seal operation
    /// </summary>
    public class PDFElectronicSealOperation : IOperation<FileRef>
    {
        /// <summary>
        /// Logger for validation progress and for reuse of an executed instance.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<PDFElectronicSealOperation>();

        /// <summary>
        /// Holds the extension MimeTypesMap maps "pdf" to, not the literal "pdf" string the other
        /// operations use.
        /// </summary>
        private static readonly HashSet<string> SUPPORTED_SOURCE_MEDIA_TYPE = new HashSet<string>
        {
            MimeTypesMap.GetExtension("pdf")
        };

        /// <summary>
        /// A seal image may be JPEG, PNG or PDF; each entry is the extension MimeTypesMap gives for
        /// that name.
        /// </summary>
        private static readonly HashSet<string> SUPPORTED_SEAL_IMAGE_MEDIA_TYPE = new HashSet<string>
        {
            MimeTypesMap.GetExtension("jpeg"),
            MimeTypesMap.GetExtension("png"),
            MimeTypesMap.GetExtension("pdf")
        };

        /// <summary>
        ///     Represents the supported source media types for the operation
        /// </summary>
        public class SupportedSourceFormat : IMediaType
        {
            public static PDFElectronicSealOperation.SupportedSourceFormat PDF =
                new PDFElectronicSealOperation.SupportedSourceFormat("pdf");

            private readonly string format;

            private SupportedSourceFormat(string format)
            {
                this.format = format;
            }

            public string GetMediaType()
            {
                return MimeTypesMap.GetMimeType(format);
            }
        }

        private FileRefImpl inputDocument;
        private FileRefImpl sealImage;
        /// <summary>
        /// Fixed at creation; there is no setter, so wrong options mean creating a new operation.
        /// </summary>
        private readonly SealOptions sealOptions;
        /// <summary>
        /// Set only after the seal call returns, so a failed call can be retried on the same
        /// instance.
        /// </summary>
        private bool isInvoked;

        private PDFElectronicSealOperation(SealOptions sealOptions)
        {
            this.sealOptions = sealOptions;
        }

        /// <summary>
        ///     Adds the source file as input to the operation. Only one input per <see cref="PDFElectronicSealOperation" /> can be
        ///     set
        ///     so this should be called ONLY ONCE for one operation.
        /// </summary>
        /// <param name="inputDoc">Input Document</param>
        public void SetInput(FileRef inputDoc)
        {
            // Null is rejected with NullReferenceException here, unlike the other operations'
            // setters.
            if (inputDoc == null)
                throw new NullReferenceException("No input was set for operation");

            inputDocument = (FileRefImpl) inputDoc;
        }

        /// <summary>
        ///     Sets the visual elements to be added to the document. Only one source of Seal asset can be set per
        ///     <see cref="PDFElectronicSealOperation" /> so this should be called ONLY ONCE for one operation.
        /// </summary>
        /// <param name="sealImage">Seal visual element in one of the supported types</param>
        public void SetSealImage(FileRef sealImage)
        {
            // A null image is ignored and leaves any earlier image in place, so an image cannot be
            // cleared once set.
            if (sealImage != null) this.sealImage = (FileRefImpl) sealImage;
        }

        /// <summary>
        ///     Creates a new instance of PDF Electronic Seal operation with no valid inputs yet and reference to be set. <br></br>
        ///     File Refs can be set using
        ///     {{@link #SetInput(FileRef)} and {@link #SetSealImage(FileRef) (FileRef)}} .<br></br>
        /// </summary>
        /// <param name="sealOptions">Represents the seal images as well as their placement </param>
        /// <returns>
        ///     Operation instance of {<see cref="PDFElectronicSealOperation" />} to be executed once
        /// </returns>
        public static PDFElectronicSealOperation CreateNew(SealOptions sealOptions)
        {
            // Null options are accepted here and rejected later in Validate.
            return new PDFElectronicSealOperation(sealOptions);
        }

        /// <summary>
        ///     Executes the operation. Before executing the operation. Please note that a while executing this operation current
        ///     thread might get blocked for indefinte time based on your requests queue.
        /// </summary>
        /// <param name="context">
        ///     The execution context containing the client configuration and OAuth credentials. For more information
        ///     on how to set
        ///     up Execution Context, refer <see cref="ExecutionContext" />
        /// </param>
        /// <returns>
        ///     A <see cref="FileRef" /> to the sealed pdf.
        /// </returns>
        public FileRef Execute(ExecutionContext context)
        {
            // Checked first so a reused instance fails before validation.
            ValidateInvocationCount();
            var contextImpl = (InternalExecutionContext) context;
            Validate(contextImpl);
            try
            {
                // A new request id is made on every call and passed to the service with the
                // document.
                var requestId = Guid.NewGuid().ToString();
                Logger.Info("All validations successfully done. Beginning PDF electronic seal operation execution");
                // Unlike the other operations, the extension is passed as "pdf" directly rather
                // than looked up through MimeTypesMap.
                var tempOutputFilePath =
                    FilePathUtil.GetTempDestinationFilePath(
                        FilePathUtil.GetRandomTargetFileName("pdf"));

                // The seal image may be null; it is passed on as is because it was never required.
                PDFElectronicSealService.SealDocument(contextImpl, inputDocument, sealOptions, sealImage,
                    requestId,
                    GetType().Name, tempOutputFilePath);

                // Set only after the seal call succeeds.
                isInvoked = true;

                var outDoc = (FileRefImpl) FileRef.CreateFromLocalFile(tempOutputFilePath);
                outDoc.IsOperationFile = true;
                return outDoc;
            }
            catch (ServiceApiException ex)
            {
                // Rethrowing with "throw ex" resets the stack trace to this point.
                throw ex;
            }
        }

        /// <summary>
        ///     Method to validate various parameters to proceed with service call.
        /// </summary>
        /// <param name="context">
        ///     The execution context containing the client configuration and OAuth credentials. For more information
        ///     on how to set
        ///     up Execution Context, refer <see cref="ExecutionContext" />
        /// </param>
        private void Validate(InternalExecutionContext context)
        {
            // Checked before the context so a missing input is reported first, as
            // ArgumentException.
            if (inputDocument == null)
                throw new ArgumentException("No input was set for operation");

            ValidationUtil.ValidateClientContext(context);
            ValidationUtil.ValidateInput(inputDocument, SUPPORTED_SOURCE_MEDIA_TYPE);

            // The seal image is optional; it is format checked only when one has been set.
            if (sealImage != null) ValidationUtil.ValidateInput(sealImage, SUPPORTED_SEAL_IMAGE_MEDIA_TYPE);

            // Null options are caught here rather than in CreateNew.
            if (sealOptions == null)
                throw new ArgumentException("PDF Electronic Seal options cannot be null");

            ValidationUtil.ValidateSealOptions(sealOptions);
        }

        private void ValidateInvocationCount()
        {
            if (isInvoked)
            {
                Logger.Error("Operation instance must only be invoked once");
                throw new InvalidOperationException("Operation instance must not be reused, can only be invoked once");
            }
        }
    }
}
