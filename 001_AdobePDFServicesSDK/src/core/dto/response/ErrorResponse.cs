/*
 * BaseResponse gives a response DTO an optional nested error object, and ErrorResponse carries
 * that error's code, message and report error code, mapped from serialized fields named error,
 * code, message and reportErrorCode.
 */
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.core.dto.response
{
    /// <summary>
    /// Base class for any response that has error code
    /// </summary>
    [DataContract]
    public class BaseResponse
    {
        [DataMember(EmitDefaultValue = false)] private readonly ErrorResponse error;

        public ErrorResponse Error => error;
    }

    [DataContract]
    public class ErrorResponse
    {
        [DataMember(EmitDefaultValue = false)] private readonly string code;
        [DataMember(EmitDefaultValue = false)] private readonly string message;
        [DataMember(EmitDefaultValue = false)] private readonly string reportErrorCode;

        /// <summary>
        /// Lets code build an error value directly, without deserialization.
        /// </summary>
        public ErrorResponse(string code, string message, string reportErrorCode)
        {
            this.code = code;
            this.message = message;
            this.reportErrorCode = reportErrorCode;
        }

        public string Code => code;

        public string Message => message;

        public string ReportErrorCode => reportErrorCode;
    }
}
