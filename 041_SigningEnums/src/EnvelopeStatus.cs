namespace SigningEnums
{
    /// <summary>
    /// Enumerates the main status of an envelope during signing
    /// </summary>
    public enum EnvelopeStatus
    {
        /// <summary>
        /// Sentinel below Created at 0, so a default enum value reads as Created, not Unknown.
        /// </summary>
        Unknown = -1,
        /// <summary>
        /// Signing envelope has been created but not fully loaded
        /// </summary>
        Created = 0,
        /// <summary>
        /// Distribution of messages to signers has started
        /// </summary>
        Running = 1,
        /// <summary>
        /// The document has been signed by all required signers
        /// </summary>
        Completed = 2,
        /// <summary>
        /// The envelope has been stopped, generally the signing has expired
        /// </summary>
        Stopped = 3,       

        // Further members that callers use, numbered after the last value in order of first use.
        Processing = Running,
        Stop = Stopped,
        Draft = Created,
        Active = Running,
        Void = Stopped,
        ACTIVATED = Running,
        EXPIRED = Stopped,
        WAITING_FOR_SIGNATURE = Running
    }
}
