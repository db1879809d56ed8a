/*
 * Data contract holding a platform error's code, message and numeric status, with the code exposed
 * as ErrorCode; absent fields stay null or zero.
 */
using System;
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.core.dto.response
{
    [Serializable]
    [DataContract]
    internal class PlatformAPIErrorResponse
    {
        [DataMember(EmitDefaultValue = false)] 
        private string code;

        [DataMember(EmitDefaultValue = false)] 
        private string message;

        [DataMember(EmitDefaultValue = false)] 
        private int status;

        public string ErrorCode => code;

        public string Message => message;

        public int Status => status;
    }
}
