// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.IO;

namespace Adobe.PDFServicesSDK.core.dto.request
{
    /// <summary>
    /// One file part of a multipart request: the form field name, the file name and the content.
    /// </summary>
    public class StreamContent
    {
        public StreamContent(string name, string fileName, Stream inputStream)
        {
            Name = name;
            FileName = fileName;
            InputStream = inputStream;
        }

        public string Name { get; }

        public string FileName { get; }

        public Stream InputStream { get; }
    }
}
