/*
 * Names the kinds of e-mail; with no explicit values, Other is 0 and ExpiredInfo is 8.
 */
namespace SigningEnums
{
    public enum EmailType
    {
        Other,
        SigningRequest,
        SigningReminder,
        SignedInfo,
        SimplePlainTextEmail,
        RejectedInfo,
        Notification,
        SimpleHtmlEmail,
        ExpiredInfo
    }
}
