// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core.input;
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.options.electronicseal;
using Adobe.PDFServicesSDK.options.protectpdf;

namespace Adobe.PDFServicesSDK.core.util
{
    /// <summary>
    /// Checks an operation's context and inputs before anything is sent; each failure throws
    /// ArgumentException (ArgumentNullException for a missing value).
    /// </summary>
    public static class ValidationUtil
    {
        public static void ValidateClientContext(InternalExecutionContext context)
        {
            ObjectUtil.RequireNonNull(context, "Client Context not initialized before invoking the operation");
            context.Validate();
        }

        /// <summary>
        /// The file must exist (a local file or a stream) and have one of the supported extensions.
        /// </summary>
        public static void ValidateInput(FileRefImpl fileRef, HashSet<string> supportedExtensions)
        {
            ObjectUtil.RequireNonNull(fileRef, "No input was set for the operation");
            if (!fileRef.Exists())
            {
                throw new ArgumentException($"Input file does not exist: {fileRef}");
            }

            var extension = fileRef.Extension?.ToLowerInvariant();
            if (extension == null || !supportedExtensions.Contains(extension))
            {
                throw new ArgumentException($"Input file format is not supported: {fileRef}");
            }
        }

        public static void ValidateInsertFilesInputs(HashSet<string> supportedExtensions,
            SortedDictionary<int, List<CombineOperationInput>> filesToInsert)
        {
            if (filesToInsert == null || filesToInsert.Count == 0)
            {
                throw new ArgumentException("No files to insert in the base input file");
            }

            foreach (var entry in filesToInsert)
            {
                if (entry.Key < 1)
                {
                    throw new ArgumentException($"Base file page must be 1 or more: {entry.Key}");
                }

                foreach (var input in entry.Value)
                {
                    ValidateInput(input.SourceFileRef, supportedExtensions);
                    if (input.IsPageRangesNullOrEmpty())
                    {
                        throw new ArgumentException("No page ranges for a file to insert");
                    }

                    foreach (var range in input.PageRanges.Ranges)
                    {
                        if (range.Start < 1 || range.End < range.Start)
                        {
                            throw new ArgumentException($"Invalid page range {range.Start}-{range.End}");
                        }
                    }
                }
            }
        }

        public static void ValidateSealOptions(SealOptions sealOptions)
        {
            if (string.IsNullOrEmpty(sealOptions.ProviderName) || string.IsNullOrEmpty(sealOptions.CredentialID) ||
                string.IsNullOrEmpty(sealOptions.Pin))
            {
                throw new ArgumentException("Seal options need the provider name, the credential id and the PIN");
            }

            if (string.IsNullOrEmpty(sealOptions.FieldName) || sealOptions.PageNumber < 1)
            {
                throw new ArgumentException("Seal options need a field name and a page number of 1 or more");
            }
        }

        public static void ValidateProtectPDFOptions(ProtectPDFOptions protectPDFOptions)
        {
            ObjectUtil.RequireNonNull(protectPDFOptions, "Protect PDF options must not be null");
            if (string.IsNullOrEmpty(protectPDFOptions.UserPassword) && string.IsNullOrEmpty(protectPDFOptions.OwnerPassword))
            {
                throw new ArgumentException("Protect PDF options need a user password or an owner password");
            }
        }

        public static void ValidatePasswordToRemoveProtection(string password)
        {
            if (string.IsNullOrEmpty(password))
            {
                throw new ArgumentException("Password for removing protection must not be null or empty");
            }
        }
    }
}
