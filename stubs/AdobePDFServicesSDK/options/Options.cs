// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Collections.Generic;
using Newtonsoft.Json.Linq;

namespace Adobe.PDFServicesSDK.options.documentmerge
{
    public class OutputFormat
    {
        public static readonly OutputFormat DOCX = new OutputFormat("docx");
        public static readonly OutputFormat PDF = new OutputFormat("pdf");

        private OutputFormat(string format)
        {
            Format = format;
        }

        public string Format { get; }
    }

    /// <summary>
    /// The JSON data merged into the template document, the format of the result, and optional
    /// JSON fragments the template refers to.
    /// </summary>
    public class DocumentMergeOptions
    {
        public DocumentMergeOptions(JObject jsonDataForMerge, OutputFormat outputFormat)
        {
            JsonDataForMerge = jsonDataForMerge;
            OutputFormat = outputFormat;
        }

        public JObject JsonDataForMerge { get; }

        public OutputFormat OutputFormat { get; }

        public JObject Fragments { get; set; }
    }
}

namespace Adobe.PDFServicesSDK.options.exportpdf
{
    public enum ExportPDFTargetFormat
    {
        DOC,
        DOCX,
        PPTX,
        XLSX,
        RTF
    }

    public class ExportPDFOptions
    {
        /// <summary>
        /// Language of the text recognised in scanned pages, e.g. "en-US"; null leaves it to the service.
        /// </summary>
        public string OCRLocale { get; set; }
    }
}

namespace Adobe.PDFServicesSDK.options.exportpdftoimages
{
    public enum ExportPDFToImagesTargetFormat
    {
        JPEG,
        PNG
    }

    /// <summary>
    /// One image per page, or all page images in one zip file.
    /// </summary>
    public class ExportPDFToImagesOutputType
    {
        public static readonly ExportPDFToImagesOutputType LIST_OF_PAGE_IMAGES =
            new ExportPDFToImagesOutputType("listOfPageImages");
        public static readonly ExportPDFToImagesOutputType ZIP_OF_IMAGES = new ExportPDFToImagesOutputType("zipOfPageImages");

        private readonly string value;

        private ExportPDFToImagesOutputType(string value)
        {
            this.value = value;
        }

        public override string ToString()
        {
            return value;
        }
    }
}

namespace Adobe.PDFServicesSDK.options.extractpdf
{
    public enum ExtractElementType
    {
        TEXT,
        TABLES
    }

    public class ExtractPDFOptions
    {
        public List<ExtractElementType> ElementsToExtract { get; } = new List<ExtractElementType>();
    }
}

namespace Adobe.PDFServicesSDK.options.ocr
{
    public class OCROptions
    {
        /// <summary>
        /// Language of the text to recognise, e.g. "en-US"; null leaves it to the service.
        /// </summary>
        public string Locale { get; set; }
    }
}

namespace Adobe.PDFServicesSDK.options.pdfproperties
{
    public class PDFPropertiesOptions
    {
        public bool IncludePageLevelProperties { get; set; }
    }
}

namespace Adobe.PDFServicesSDK.options.protectpdf
{
    /// <summary>
    /// Password to open the document (user) and/or to change its permissions (owner).
    /// </summary>
    public class ProtectPDFOptions
    {
        public string UserPassword { get; set; }

        public string OwnerPassword { get; set; }
    }
}

namespace Adobe.PDFServicesSDK.options.electronicseal
{
    /// <summary>
    /// The signing credential (provider, credential id, PIN) and the signature field that gets the seal.
    /// </summary>
    public class SealOptions
    {
        public string ProviderName { get; set; }

        public string CredentialID { get; set; }

        public string Pin { get; set; }

        public string FieldName { get; set; }

        public int PageNumber { get; set; } = 1;
    }
}
