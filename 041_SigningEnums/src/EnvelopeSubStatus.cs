namespace SigningEnums
{
    /// <summary>
    /// Enumerates the sub status of an envelope during signing
    /// </summary>
    public enum EnvelopeSubStatus
    {
        /// <summary>
        /// Unknown sub status.
        /// </summary>
        Unknown = -1,
        /// <summary>
        /// Envelope is being created and loaded with documents and recipient set
        /// </summary>
        Uploading = 0,
        /// <summary>
        /// Envelope has started preparing, documents are being combined
        /// </summary>
        Preparing = 1,
        /// <summary>
        /// Envelope is ready to run (start signing)
        /// </summary>
        ReadyToRun = 2,
        /// <summary>
        /// Signing has started (messages have been distributed)
        /// </summary>
        Started = 3,        

        /// <summary>
        /// At least one recipient has been distributed
        /// </summary>
        Delivered = 4,
        /// <summary>
        /// At least one recipient has signed
        /// </summary>
        Signed = 5,
        /// <summary>
        /// All required recipients have signed and completing state has been reached
        /// This is a failsafe ensure that small delay while complete envelope can be run
        /// without making it appear hanged
        /// </summary>
        Completing = 6,

        /// <summary>
        /// The envelope signing has completed
        /// </summary>
        Active = 7,
        /// <summary>
        /// The envelope/documents has/have been archieved
        /// </summary>
        Retired = 8,
        /// <summary>
        /// The envelope was rejected by at least one signer
        /// </summary>
        Rejected = 9,
        /// <summary>
        /// The envelope has been voided
        /// </summary>
        Voided = 10,
        /// <summary>
        /// The envelope signing has expired
        /// </summary>
        Expired = 11,
        /// <summary>
        /// An error occured in processing the envelope
        /// </summary>
        Error = 12,

        // Further members that callers use, numbered after the last value in order of first use.
        Completed = Signed,
        VoidfromAPI = Voided,
        GoneLive_Incomplete = 13,
        ABORTED = 14,
        Canceled = Voided,
        Upload = Uploading
    }
}
