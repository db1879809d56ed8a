namespace SigningEnums
{
    /// <summary>
    /// Unknown is -1, so the default 0 means Serial. The member name Parralel is used as spelled.
    /// </summary>
    public enum SigningOrder
    {
        Unknown = -1,
        Serial = 0,
        Parralel = 1,

        // Further members that callers use, numbered after the last value in order of first use.
        Parallel = Parralel
    }
}
