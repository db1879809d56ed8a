namespace SigningEnums
{
    /// <summary>
    /// Unknown is -1, and the members after Created take 1 to 10 by declaration order. Insert
    /// nothing in the middle; only append.
    /// </summary>
    public enum SignerStatus
    {
        Unknown = -1,
        Created = 0,
        EmailQueued,
        Sent,
        Delivered,
        Disclosure,
        Signing,
        Signed,
        Rejected,
        Voided,
        AssignedToAnother,
        EmailIsRejected,

        // Further members that callers use, numbered after the last value in order of first use.
        Pending = EmailQueued,
        Declined = Rejected,
        Completed = Signed,
        InProgress = Signing,
        WrongEmailAddress = EmailIsRejected
    }
}
