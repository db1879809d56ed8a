/*
 * Holds an error code together with a message and a details string.
 */
using SigningEnums;

namespace SigningModel
{
    public class ErrorEntity
    {
        public ErrorCodeType ErrorCode { get; set; }
        public string Message { get; set; }
        public string Details { get; set; }
    }
}
