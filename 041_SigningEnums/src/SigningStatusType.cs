/*
 * Screen states of the signing flow, implicitly numbered 0 to 21 as the trailing comments record.
 */
using SigningEnums;

namespace SigningEnums
{
    public enum SigningStatusType
    {
        /// <summary>
        /// No value is explicit, so inserting or reordering a member shifts every later number and
        /// puts the trailing comments out of step.
        /// </summary>
        ProgressWheel,        // 0
        ShowIncludeDisclosure,// 1
        AllowSigning,         // 2
        SignerCompleted,      // 3
        Rejected,             // 4
        CompletedActive,      // 5
        Voided,               // 6
        Expired,              // 7
        CompletedRetired,     // 8
        Error,                // 9
        NotFound,             // 10
        TwoFactorLogin,       // 11
        DocumentsDownload,    // 12
        TwoFactorDownload,    // 13
        /// <summary>
        /// Login and download states pair up per method: TwoFactor 11 and 13, NemLogIn 14 and 15,
        /// BankId 16 and 17.
        /// </summary>
        NemLogInLogin,        // 14
        NemLogInDownload,     // 15
        BankIdLogin,          // 16
        BankIdDownload,       // 17
        AssignedToAnother,    // 18
        RedirectToLogin, // 19
        NotSignerTurn,		  // 20
        SignWithMobile,        // 21
    }
}
