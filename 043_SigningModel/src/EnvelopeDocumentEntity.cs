/*
 * Represents one document of an envelope, with metadata, child collections of tabs and page
 * presentations, and content held either as bytes or as a Base64 string. The Content getter
 * decodes DocumentBase64 on first read and caches the bytes in the private field. ScriptIgnore
 * keeps the bytes and storage details out of JavaScriptSerializer output, while DocumentBase64 is
 * still serialized.
 */
using SigningEnums;
using System;
using System.Collections.Generic;
using System.Web.Script.Serialization;

namespace SigningModel
{
    public class EnvelopeDocumentEntity
    {
        [ScriptIgnore]
        private byte[] content;

        public EnvelopeDocumentEntity()
        {
            EnvelopeDocumentPresentations = new HashSet<EnvelopeDocumentPresentationEntity>();
            EnvelopeDocumentTabs = new HashSet<EnvelopeDocumentTabEntity>();
        }

        public Guid DocumentId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public string Name { get; set; }
        public string ExternalDocumentId { get; set; }
        public EnvelopeDocumentType DocumentType { get; set; }
        public string SignedDocumentName { get; set; }
        public int Sort { get; set; }
        public int? PageCount { get; set; }
        public string DocumentBase64 { get; set; }

        [ScriptIgnore]
        public byte[] Content
        {
            get
            {
                // Once cached, later changes to DocumentBase64 are not seen until Content is set
                // to null.
                if (content != null)
                {
                    return content;
                }
                // Null or empty Base64 caches an empty array, and a null cache is rebuilt on read,
                // so the getter never returns null.
                if (String.IsNullOrEmpty(DocumentBase64))
                {
                    content = new byte[0];
                }
                else
                {
                    content = Convert.FromBase64String(DocumentBase64);
                }
                return content;
            }
            set { content = value; }
        }

        [ScriptIgnore]
        public string EnvelopeStorePath { get; set; }
        [ScriptIgnore]
        public StorageEntity BlobStorage { get; set; }
        [ScriptIgnore]
        public StorageEntity GeneralStorage { get; set; }

        public virtual ICollection<EnvelopeDocumentPresentationEntity> EnvelopeDocumentPresentations { get; set; }
        public virtual ICollection<EnvelopeDocumentTabEntity> EnvelopeDocumentTabs { get; set; }
        public virtual EnvelopeEntity Envelope { get; set; }
    }
}
