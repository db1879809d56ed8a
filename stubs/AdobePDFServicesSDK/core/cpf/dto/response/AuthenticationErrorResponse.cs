// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.core.cpf.dto.response
{
    /// <summary>
    /// OAuth error body of a token request ("error" and "error_description").
    /// </summary>
    [DataContract]
    internal class AuthenticationErrorResponse
    {
        [DataMember(Name = "error", EmitDefaultValue = false)]
        private string errorCode;

        [DataMember(Name = "error_description", EmitDefaultValue = false)]
        private string errorDescription;

        public string ErrorCode => errorCode;

        public string ErrorDescription
        {
            get => errorDescription;
            set => errorDescription = value;
        }
    }
}
