// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
// JSON bodies of the jobs, one namespace per operation as the services name them.
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using Adobe.PDFServicesSDK.core.dto.request;
using Adobe.PDFServicesSDK.options;
using Newtonsoft.Json.Linq;

namespace Adobe.PDFServicesSDK.core.dto.request.combinePDF
{
    [DataContract]
    public class CombinePDFAsset
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "pageRanges", EmitDefaultValue = false)] private readonly List<PageRange> pageRanges;

        public CombinePDFAsset(string assetID, List<PageRange> pageRanges)
        {
            this.assetID = assetID;
            this.pageRanges = pageRanges;
        }
    }

    [DataContract]
    public class CombinePDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assets")] private readonly List<CombinePDFAsset> assets;

        public CombinePDFRequest(List<CombinePDFAsset> assets)
        {
            this.assets = assets;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.documentMerge
{
    [DataContract]
    public class DocumentMergeRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "outputFormat")] private readonly string outputFormat;
        [DataMember(Name = "jsonDataForMerge")] private readonly JObject jsonDataForMerge;
        [DataMember(Name = "fragments", EmitDefaultValue = false)] private readonly JObject fragments;

        public DocumentMergeRequest(string assetID, string outputFormat, JObject jsonDataForMerge, JObject fragments)
        {
            this.assetID = assetID;
            this.outputFormat = outputFormat;
            this.jsonDataForMerge = jsonDataForMerge;
            this.fragments = fragments;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.exportPDF
{
    using Adobe.PDFServicesSDK.options.exportpdf;
    using Adobe.PDFServicesSDK.options.exportpdftoimages;

    [DataContract]
    public class ExportPDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "targetFormat")] private readonly string targetFormat;
        [DataMember(Name = "ocrLang", EmitDefaultValue = false)] private readonly string ocrLang;

        public ExportPDFRequest(string assetID, ExportPDFTargetFormat targetFormat, ExportPDFOptions options)
        {
            this.assetID = assetID;
            this.targetFormat = targetFormat.ToString().ToLowerInvariant();
            ocrLang = options?.OCRLocale;
        }
    }

    [DataContract]
    public class ExportPDFToImagesRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "targetFormat")] private readonly string targetFormat;
        [DataMember(Name = "outputType")] private readonly string outputType;

        public ExportPDFToImagesRequest(string assetID, ExportPDFToImagesTargetFormat targetFormat,
            ExportPDFToImagesOutputType outputType)
        {
            this.assetID = assetID;
            this.targetFormat = targetFormat.ToString().ToLowerInvariant();
            this.outputType = outputType?.ToString();
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.extractPDF
{
    using Adobe.PDFServicesSDK.options.extractpdf;

    [DataContract]
    public class ExtractPDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "elementsToExtract", EmitDefaultValue = false)] private readonly List<string> elementsToExtract;

        public ExtractPDFRequest(string assetID, ExtractPDFOptions options)
        {
            this.assetID = assetID;
            elementsToExtract = options?.ElementsToExtract.Select(element => element.ToString().ToLowerInvariant()).ToList();
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.linearizePDF
{
    [DataContract]
    public class LinearizePDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;

        public LinearizePDFRequest(string assetID)
        {
            this.assetID = assetID;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.ocrPDF
{
    using Adobe.PDFServicesSDK.options.ocr;

    [DataContract]
    public class OCRPDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "ocrLang", EmitDefaultValue = false)] private readonly string ocrLang;

        public OCRPDFRequest(string assetID, OCROptions options)
        {
            this.assetID = assetID;
            ocrLang = options?.Locale;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.pdfProperties
{
    using Adobe.PDFServicesSDK.options.pdfproperties;

    [DataContract]
    public class PDFPropertiesRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "pageLevel")] private readonly bool pageLevel;

        public PDFPropertiesRequest(string assetID, PDFPropertiesOptions options)
        {
            this.assetID = assetID;
            pageLevel = options != null && options.IncludePageLevelProperties;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.removeProtection
{
    [DataContract]
    public class RemoveProtectionRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "password")] private readonly string password;

        public RemoveProtectionRequest(string assetID, string password)
        {
            this.assetID = assetID;
            this.password = password;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.cpf.dto.request.protectPDF
{
    using Adobe.PDFServicesSDK.options.protectpdf;

    [DataContract]
    public class ProtectPDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "userPassword", EmitDefaultValue = false)] private readonly string userPassword;
        [DataMember(Name = "ownerPassword", EmitDefaultValue = false)] private readonly string ownerPassword;

        public ProtectPDFRequest(string assetID, ProtectPDFOptions options)
        {
            this.assetID = assetID;
            userPassword = options.UserPassword;
            ownerPassword = options.OwnerPassword;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.electronicSeal
{
    using Adobe.PDFServicesSDK.options.electronicseal;

    /// <summary>
    /// The seal options as the job's JSON carries them.
    /// </summary>
    [DataContract]
    public class SealParams
    {
        [DataMember(Name = "providerName")] private string providerName;
        [DataMember(Name = "credentialID")] private string credentialID;
        [DataMember(Name = "pin")] private string pin;
        [DataMember(Name = "fieldName")] private string fieldName;
        [DataMember(Name = "pageNumber")] private int pageNumber;

        public static SealParams createFrom(SealOptions sealOptions)
        {
            return new SealParams
            {
                providerName = sealOptions.ProviderName,
                credentialID = sealOptions.CredentialID,
                pin = sealOptions.Pin,
                fieldName = sealOptions.FieldName,
                pageNumber = sealOptions.PageNumber
            };
        }
    }

    [DataContract]
    public class PDFElectronicSealRequest : PlatformApiDTO
    {
        [DataMember(Name = "inputDocumentAssetID")] private readonly string assetID;
        [DataMember(Name = "sealImageAssetID", EmitDefaultValue = false)] private readonly string sealImageAssetID;
        [DataMember(Name = "sealOptions")] private readonly SealParams sealParams;

        public PDFElectronicSealRequest(string assetID, string sealImageAssetID, SealParams sealParams)
        {
            this.assetID = assetID;
            this.sealImageAssetID = sealImageAssetID;
            this.sealParams = sealParams;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.pageManipulation
{
    /// <summary>
    /// Turns the given pages by an angle (90, 180 or 270 degrees clockwise).
    /// </summary>
    [DataContract]
    public class PageAction
    {
        [DataMember(Name = "angle")] private readonly int angle;
        [DataMember(Name = "pageRanges")] private readonly List<PageRange> pageRanges;

        public PageAction(int angle, PageRanges pages)
        {
            this.angle = angle;
            pageRanges = pages.Ranges;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.pageManipulation.rotatePages
{
    [DataContract]
    public class RotatePagesRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "pageActions")] private readonly List<PageAction> pageActions;

        public RotatePagesRequest(string assetID, List<PageAction> pageActions)
        {
            this.assetID = assetID;
            this.pageActions = pageActions;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.splitPDF
{
    /// <summary>
    /// Splits by page ranges, or else into files of pageCount pages, or else into fileCount files.
    /// </summary>
    [DataContract]
    public class SplitPDFRequest : PlatformApiDTO
    {
        [DataMember(Name = "assetID")] private readonly string assetID;
        [DataMember(Name = "pageRanges", EmitDefaultValue = false)] private readonly List<PageRange> pageRanges;
        [DataMember(Name = "pageCount", EmitDefaultValue = false)] private readonly int pageCount;
        [DataMember(Name = "fileCount", EmitDefaultValue = false)] private readonly int fileCount;

        public SplitPDFRequest(string assetID, PageRanges pageRanges, int pageCount, int fileCount)
        {
            this.assetID = assetID;
            this.pageRanges = pageRanges?.Ranges;
            this.pageCount = pageCount;
            this.fileCount = fileCount;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.request.storage
{
    [DataContract]
    public class AssetUploadURIRequest
    {
        [DataMember(Name = "mediaType")] private readonly string mediaType;

        public AssetUploadURIRequest(string mediaType)
        {
            this.mediaType = mediaType;
        }
    }
}

namespace Adobe.PDFServicesSDK.core.dto.response.storage
{
    /// <summary>
    /// The new asset's id and the URI its content is uploaded to.
    /// </summary>
    [DataContract]
    public class AssetUploadURIResponse
    {
        [DataMember(Name = "assetID")] private string assetID;
        [DataMember(Name = "uploadUri")] private string uri;

        public string AssetID => assetID;

        public string Uri => uri;
    }
}
