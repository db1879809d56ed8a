namespace SigningEnums
{
    /// <summary>
    /// Account type
    /// </summary>
    public enum AccountType : int
    {
        /// <summary>
        /// Trial account (used for storing registered account e-mail)
        /// </summary>
        Trial = 0,
        /// <summary>
        /// Business account
        /// </summary>
        Business = 1,
        /// <summary>
        /// Future use account category 1
        /// </summary>
        FutureUse1 = 2,
        /// <summary>
        /// Future use account category 2
        /// </summary>
        FutureUse2 = 3    
    }
}
