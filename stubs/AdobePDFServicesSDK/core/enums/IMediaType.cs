// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
namespace Adobe.PDFServicesSDK.core.enums
{
    /// <summary>
    /// A source format an operation accepts, by its media type.
    /// </summary>
    public interface IMediaType
    {
        string GetMediaType();
    }
}
