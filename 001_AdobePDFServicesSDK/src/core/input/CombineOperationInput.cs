/*
 * Pairs one source file reference with an optional set of page ranges, forming one entry of a
 * combine or replace request; callers can test IsPageRangesNullOrEmpty before relying on the
 * ranges.
 */
using Adobe.PDFServicesSDK.core.io;
using Adobe.PDFServicesSDK.options;

namespace Adobe.PDFServicesSDK.core.input
{
    public class CombineOperationInput
    {
        private FileRefImpl sourceFileRef;
        private PageRanges pageRanges;

        public FileRefImpl SourceFileRef
        {
            get => sourceFileRef;
            set => sourceFileRef = value;
        }

        public PageRanges PageRanges
        {
            get => pageRanges;
            set => pageRanges = value;
        }

        public CombineOperationInput()
        {
        }

        public CombineOperationInput(FileRefImpl sourceFileRef)
        {
            SourceFileRef = sourceFileRef;
        }

        public CombineOperationInput(FileRefImpl sourceFileRef, PageRanges pageRanges)
        {
            SourceFileRef = sourceFileRef;
            PageRanges = pageRanges;
        }

        /// <summary>
        /// Returns true both when no PageRanges object was set and when one exists but holds zero
        /// ranges, so the two cases are treated alike.
        /// </summary>
        public bool IsPageRangesNullOrEmpty()
        {
            if (PageRanges == null || PageRanges.Ranges.Count == 0)
            {
                return true;
            }

            return false;
        }
    }
}
