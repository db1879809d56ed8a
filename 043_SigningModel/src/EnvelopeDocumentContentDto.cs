/*
 * Carries one chunk of a document's bytes, with its start and end offsets, two hash strings, a
 * last-chunk flag and an optional total length.
 */
using System;

namespace SigningModel
{
    public class EnvelopeDocumentContentDto
    {
        public Guid DocumentId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public Byte[] Content { get; set; }
        public string Md5 { get; set; }
        public string FullMd5 { get; set; }
        public bool IsLastChunk { get; set; }
        public long ChunkStart { get; set; }
        public long ChunkEnd { get; set; }
        public long? TotalLength { get; set; }
    }
}
