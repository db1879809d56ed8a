namespace SigningEnums
{
    /// <summary>
    /// The language type of the account
    ///
    /// Give the bit sequences that will compose the scenarios to be considered
    ///
    /// </summary>
    public enum AllowedLanguageType : int
    {
        /// <summary>
        /// Danish
        /// </summary>
        Danish = 1,
        /// <summary>
        /// English (United States)
        /// </summary>
        English = 2,
        /// <summary>
        /// Swedish
        /// </summary>
        Swedish = 4,
        /// <summary>
        /// German
        /// </summary>
        German = 9,
    }
}
