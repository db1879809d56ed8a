// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;
using System.IO;

namespace Adobe.PDFServicesSDK.core.util
{
    public static class FilePathUtil
    {
        /// <summary>
        /// Extension of a file path without the dot, e.g. "pdf"; empty when the path has none.
        /// </summary>
        public static string GetExtension(string filePath)
        {
            return Path.GetExtension(filePath).TrimStart('.');
        }

        /// <summary>
        /// A file name made of a new GUID and the given extension.
        /// </summary>
        public static string GetRandomTargetFileName(string extension)
        {
            return Guid.NewGuid().ToString("N") + "." + extension;
        }

        /// <summary>
        /// Full path of the file name in this client's folder under the system temporary folder.
        /// </summary>
        public static string GetTempDestinationFilePath(string fileName)
        {
            return Path.Combine(Path.GetTempPath(), "PDFServicesSDKResult", fileName);
        }

        public static void SaveByteArrayToFile(byte[] bytes, string filePath)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(filePath));
            File.WriteAllBytes(filePath, bytes);
        }
    }
}
