namespace SigningEnums
{
    /// <summary>
    /// Types of envelope activity that can occur
    /// </summary>
    public enum ActivityType : int
    {
        /// <summary>
        /// A signing envelope was created
        /// </summary>
        EnvelopeCreated = 0,
        /// <summary>
        /// A message was distributed to a signer
        /// </summary>
        EnvelopeDistributionStarted = 1,
        /// <summary>
        /// Sent an e-mail to a signer
        /// </summary>
        EnvelopeDistributedToSigner = 2,
        /// <summary>
        /// Signer has opened the envelope
        /// </summary>
        EnvelopeOpenedBySigner = 3,
        /// <summary>
        /// Signer has accepted the disclosure
        /// </summary>
        EnvelopeSignatureDisclosureAcceptedBySigner = 4,
        /// <summary>
        /// Signer has signed the envelope
        /// </summary>
        EnvelopeSignedBySigner = 5,
        /// <summary>
        /// All required signers have signed and the envelope is complete
        /// </summary>
        EnvelopeSigningCompleted = 6,
        /// <summary>
        /// The envelope has expired
        /// </summary>
        EnvelopeExpired = 7,
        /// <summary>
        /// The envelope has been voided
        /// </summary>
        EnvelopeVoided = 8,
        /// <summary>
        /// Signer has rejected the message
        /// </summary>
        SignerRejected = 9,
		/// <summary>
		/// An error has occurred
		/// </summary>
		Error = 10,
		/// <summary>
		/// Envelope content deleted
		/// </summary>
		EnvelopeContentDeleted = 11,
		/// <summary>
		/// Envelope reminder sent
		/// </summary>
		EnvelopeReminderSent = 12,        
		/// <summary>
		/// Message is assigned to another signer
		/// </summary>
		SignerAssignedToAnother = 13,   
        /// <summary>
        /// Expire Date for signing is extended
        /// </summary>
        SigningExpireDateExtended = 14,
        /// <summary>
        /// Signer is replaced
        /// </summary>
        SignerReplaced = 15,
        /// <summary>
        /// Signer is deleted
        /// </summary>
        SignerDeleted = 16,
        /// <summary>
        /// Signer email is changed
        /// </summary>
        SignerEmailChanged = 17,
        /// <summary>
        /// Envelope is reactivated
        /// </summary>
        EnvelopeReactivated = 18,

        // Further members that callers use, numbered after the last value in order of first use.
        Closed = EnvelopeSigningCompleted
    }
}
