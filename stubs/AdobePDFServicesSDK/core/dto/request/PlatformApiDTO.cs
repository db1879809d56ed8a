// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.core.dto.request
{
    /// <summary>
    /// Base of the JSON bodies that create a job of the service.
    /// </summary>
    [DataContract]
    public abstract class PlatformApiDTO
    {
    }
}
