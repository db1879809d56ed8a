// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Collections.Generic;
using Adobe.PDFServicesSDK.core.api;
using Adobe.PDFServicesSDK.core.dto.request.combinePDF;

namespace Adobe.PDFServicesSDK.core.service
{
    /// <summary>
    /// Joins uploaded assets, each with its page ranges, into one PDF, written to the temporary path.
    /// Insert Pages and Replace Pages are built on it.
    /// </summary>
    public class CombinePDFService
    {
        public static void Execute(InternalExecutionContext context, List<CombinePDFAsset> combinePDFAssets,
            string operation, string requestID, string temporaryDestinationPath)
        {
            var location = PlatformAPI.CreateJob(context, new CombinePDFRequest(combinePDFAssets),
                "/operation/combinepdf", operation, requestID);
            var targetCloudURI = PlatformAPI.StatusPoll(context, location, requestID).Asset.CloudUri;
            StorageService.DownloadAssets(context, new List<string> { targetCloudURI },
                new List<string> { temporaryDestinationPath }, requestID).GetAwaiter().GetResult();
        }
    }
}
