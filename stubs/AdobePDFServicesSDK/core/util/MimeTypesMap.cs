// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Collections.Generic;
using System.Linq;

namespace Adobe.PDFServicesSDK.core.util
{
    /// <summary>
    /// File extensions and media types of the formats the operations read and write.
    /// </summary>
    public static class MimeTypesMap
    {
        private static readonly Dictionary<string, string> MediaTypeByExtension = new Dictionary<string, string>
        {
            {"pdf", "application/pdf"},
            {"doc", "application/msword"},
            {"docx", "application/vnd.openxmlformats-officedocument.wordprocessingml.document"},
            {"ppt", "application/vnd.ms-powerpoint"},
            {"pptx", "application/vnd.openxmlformats-officedocument.presentationml.presentation"},
            {"xls", "application/vnd.ms-excel"},
            {"xlsx", "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"},
            {"rtf", "text/rtf"},
            {"txt", "text/plain"},
            {"html", "text/html"},
            {"zip", "application/zip"},
            {"json", "application/json"},
            {"jpeg", "image/jpeg"},
            {"jpg", "image/jpeg"},
            {"png", "image/png"},
            {"gif", "image/gif"},
            {"bmp", "image/bmp"},
            {"tif", "image/tiff"},
            {"tiff", "image/tiff"}
        };

        /// <summary>
        /// Media type of an extension ("pdf" gives "application/pdf"); null when unknown.
        /// </summary>
        public static string GetMimeType(string extension)
        {
            return extension != null && MediaTypeByExtension.TryGetValue(extension.ToLowerInvariant(), out var mediaType)
                ? mediaType
                : null;
        }

        /// <summary>
        /// Extension of a media type ("application/pdf" gives "pdf"). A value that is no media type is
        /// taken as an extension already and returned in lower case ("PNG" gives "png").
        /// </summary>
        public static string GetExtension(string mediaTypeOrExtension)
        {
            if (mediaTypeOrExtension == null)
            {
                return null;
            }

            var value = mediaTypeOrExtension.ToLowerInvariant();
            if (!value.Contains("/"))
            {
                return value;
            }

            return MediaTypeByExtension.FirstOrDefault(entry => entry.Value == value).Key;
        }
    }
}
