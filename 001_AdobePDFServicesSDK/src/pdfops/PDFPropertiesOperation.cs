using System;
using System.Collections.Generic;
using System.Runtime.InteropServices.ComTypes;
using Adobe.PDFServicesSDK.core;
using Adobe.PDFServicesSDK.core.enums;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.core.service;
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.io;
using Adobe.PDFServicesSDK.io.pdfproperties;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.options.pdfproperties;

namespace Adobe.PDFServicesSDK.pdfops
{
    /// <summary>
    ///     Represents a PDF Properties operation
    /// </summary>
    public class PDFPropertiesOperation : IOperation<PDFProperties>
    {
        /// <summary>
        /// Logger used to record reuse of an already executed instance.
        /// </summary>
        private static readonly ILog Logger = LogProvider.For<PDFPropertiesOperation>();

        /// <summary>
        /// Properties can be read from PDF input only.
        /// </summary>
        private static readonly HashSet<string> SupportedFileFormats = new HashSet<string>(new List<string>()
        {
            "pdf"
        });

        /// <summary>
        ///     Represents the supported source media types for the operation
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
        /// Stays false if the service throws, so a failed call can be retried.
        /// </summary>
        private bool isOperationExecutedOnce;
        private FileRefImpl sourceFileRef;
        /// <summary>
        /// May stay null; it is passed to the service unchecked.
        /// </summary>
        private PDFPropertiesOptions pdfPropertiesOptions;

        private PDFPropertiesOperation()
        {
        }

        /// <summary>
        ///     Creates a new instance of PDF Properties operation.
        /// </summary>
        /// <returns>
        ///    Operation instance of {<see cref="PDFPropertiesOperation"/>} to be executed once
        /// </returns>
        public static PDFPropertiesOperation CreateNew()
        {
            return new PDFPropertiesOperation();
        }

        /// <summary>
        /// Sets the pdf input file reference from which pdf properties are extracted.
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
        /// Sets the options that indicate what pdf properties need to be extracted.
        /// For example, if PDFPropertiesOptions.PageCount is set then through PDFProperties
        /// you will be able to access Page Count property of the pdf.
        /// </summary>
        /// <param name="pdfPropertiesOptions"></param>
        public void SetOptions(PDFPropertiesOptions pdfPropertiesOptions)
        {
            // Null is accepted and replaces any options set earlier.
            this.pdfPropertiesOptions = pdfPropertiesOptions;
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
        ///     A extracted pdf properties {<see cref="PDFProperties"/>} result.
        /// </returns>
        public PDFProperties Execute(ExecutionContext context)
        {
            // Checked first so a reused instance fails before validation.
            this.ValidateOperationExecution();
            var contextImpl = (InternalExecutionContext) context;
            Validate(contextImpl);

            string operationName = GetType().Name;

            // Returns the properties object directly; unlike the other operations, no temp output
            // file is made.
            PDFProperties pdfProperties = PDFPropertiesService.GetPDFProperties(contextImpl, sourceFileRef,
                pdfPropertiesOptions, operationName);

            // Marked only after the properties are returned without an exception.
            MarkOperationCompleted();
            return pdfProperties;
        }

        private void Validate(InternalExecutionContext context)
        {
            ValidationUtil.ValidateClientContext(context);
            // Only the context and the input are validated; the options are not checked here.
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
