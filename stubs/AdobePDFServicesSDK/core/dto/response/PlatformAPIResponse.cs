// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Collections.Generic;
using System.Runtime.Serialization;
using Newtonsoft.Json.Linq;

namespace Adobe.PDFServicesSDK.core.dto.response
{
    /// <summary>
    /// JSON body of a job status, or of an error, of the service.
    /// </summary>
    [DataContract]
    internal class PlatformAPIResponse
    {
        public const string STATUS_IN_PROGRESS = "in progress";
        public const string STATUS_DONE = "done";
        public const string STATUS_FAILED = "failed";

        [DataMember(Name = "status", EmitDefaultValue = false)]
        private string status;

        [DataMember(Name = "asset", EmitDefaultValue = false)]
        private PlatformAPIAsset asset;

        [DataMember(Name = "assetList", EmitDefaultValue = false)]
        private List<PlatformAPIAsset> assets;

        [DataMember(Name = "resource", EmitDefaultValue = false)]
        private PlatformAPIAsset resource;

        [DataMember(Name = "metadata", EmitDefaultValue = false)]
        private JObject metadata;

        [DataMember(Name = "error", EmitDefaultValue = false)]
        private PlatformAPIErrorResponse error;

        public string Status => status;

        public PlatformAPIAsset Asset => asset;

        public List<PlatformAPIAsset> Assets => assets ?? new List<PlatformAPIAsset>();

        public PlatformAPIAsset Resource => resource;

        public JObject Metadata => metadata;

        public PlatformAPIErrorResponse PlatformApiErrorResponse => error;
    }
}
