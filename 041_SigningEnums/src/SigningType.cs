namespace SigningEnums
{
    /// <summary>
    /// The two negative values mark signing types that are not loaded and not defined. The default
    /// 0 is Electronic, so an unset field reads as electronic signing.
    /// </summary>
    public enum SigningType
    {
        NotLoadedYet = -2,
        NotDefined = -1,
        Electronic = 0,
        MitID = 1,
        BankId = 2,
        SigningForm = 3

    }
}
