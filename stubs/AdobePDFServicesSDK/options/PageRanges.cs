// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Adobe.PDFServicesSDK.options
{
    /// <summary>
    /// Pages from Start to End, numbered from 1. No End means up to the last page.
    /// </summary>
    [DataContract]
    public class PageRange
    {
        public PageRange(int start, int? end)
        {
            Start = start;
            End = end;
        }

        [DataMember(Name = "start")]
        public int Start { get; private set; }

        [DataMember(Name = "end", EmitDefaultValue = false)]
        public int? End { get; private set; }
    }

    /// <summary>
    /// The pages of a file that an operation takes, as a list of ranges.
    /// </summary>
    public class PageRanges
    {
        public List<PageRange> Ranges { get; } = new List<PageRange>();

        public void AddRange(int start, int end)
        {
            Ranges.Add(new PageRange(start, end));
        }

        public void AddAllFrom(int start)
        {
            Ranges.Add(new PageRange(start, null));
        }

        public void AddAll()
        {
            AddAllFrom(1);
        }
    }
}
