namespace SigningEnums
{
    /// <summary>
    /// Values are explicit, and Email at 0 is the default, lowest level.
    /// </summary>
    public enum SecurityLevelType
    {
        Email = 0,
        TwoFactor = 1,
        CPR = 2,
        CVR = 3,
        BankId = 4,
        MitId = 5,

        // Further members that callers use, numbered after the last value in order of first use.
        EmailLinkOnly = Email,
        Nemid = MitId,
        Sms_Validation = TwoFactor,
        CPR_Validation = CPR,
        NemId_CPR_Validation = 6,
        No_Validation = 7,
        MobilePhone = TwoFactor,
        Ean = 8
    }
}
