/*
 * Signing action outcomes, each carrying a Description message.
 */
using System.ComponentModel;

namespace SigningEnums
{
    public enum SigningStateActionResult
    {
        /// <summary>
        /// OK is 1 and Error 0, so an uninitialised value reads as Error, not OK.
        /// </summary>
        [Description("")]
        OK = 1,
        [Description("Error making request")]
        Error = 0,
        [Description("Status has changed while request was being executed")]
        IncorrectState = 2,
        [Description("Signer Signature/Initials was not saved")]
        SignatureNotExists = 3,
    }
}
