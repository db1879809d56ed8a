// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.IO;
using Adobe.PDFServicesSDK.core.io;

namespace Adobe.PDFServicesSDK.io
{
    /// <summary>
    /// A file given to an operation or returned by one. FileRefImpl is the one implementation.
    /// </summary>
    public abstract class FileRef
    {
        public static FileRef CreateFromLocalFile(string localSource)
        {
            return new FileRefImpl(localSource);
        }

        public abstract void SaveAs(string targetDestinationPath);

        public abstract void SaveAs(Stream outputStream);
    }
}
