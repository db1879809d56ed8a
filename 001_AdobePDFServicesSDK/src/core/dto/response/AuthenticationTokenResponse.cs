/*
 * Data contract for a token response: the serialized fields bearer, access_token and expires_in
 * fill private readonly fields, which read-only properties expose, and any error comes from
 * BaseResponse.
 */
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.core.dto.response
{
    [DataContract]
    internal class AuthenticationTokenResponse : BaseResponse
    {
        [DataMember(Name = "bearer", EmitDefaultValue = false)]
        private readonly string bearer;
        [DataMember(Name = "access_token", EmitDefaultValue = false)]
        private readonly string accessToken;
        [DataMember(Name = "expires_in", EmitDefaultValue = false)]
        private readonly int expiresIn;
        
        public string Bearer => bearer;

        public string AccessToken => accessToken;

        public int ExpiresIn => expiresIn;
    }
}
