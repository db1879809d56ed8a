/*
 * Data contract mapping the serialized field downloadUri onto a private field, exposed read-only
 * as CloudUri.
 */
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.core.dto
{
    [DataContract]
    internal class PlatformAPIAsset
    {
        [DataMember(Name = "downloadUri", EmitDefaultValue = false)]
        private string cloudUri;

        public string CloudUri => cloudUri;
    }
}
