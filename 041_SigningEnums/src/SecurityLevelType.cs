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
        MitId = 5
    }
}
