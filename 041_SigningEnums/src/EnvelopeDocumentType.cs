namespace SigningEnums
{
    /// <summary>
    /// The functional use of the documents in the envelope
    /// </summary>
    public enum EnvelopeDocumentType : int
    {
        /// <summary>
        /// Unknown document
        /// </summary>
        Unknown = 0,
        /// <summary>
        /// A document to be signed. There can only be one document of this type per envelope
        /// </summary>
        PdfDocumentToSign = 1, 
        /// <summary>
        /// A combinded attachment document (If the document to be signed and all attachements
        /// are docs/images then these are combinded into one pdf document )
        /// </summary>
        CombinedDocuments = 2,        
        /// <summary>
        /// A PDF document that will be presented as an atachement prior to signing
        /// </summary>
        Attachment = 3,
        /// <summary>
        /// XML file that contains form to be filled in when document/envelope is signed
        /// </summary>
        XmlFormToFill = 4
    }
}
