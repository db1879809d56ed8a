// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using Newtonsoft.Json.Linq;

namespace Adobe.PDFServicesSDK.io.pdfproperties
{
    /// <summary>
    /// The properties of a PDF document as the service reported them (JSON).
    /// </summary>
    public class PDFProperties
    {
        private PDFProperties(JObject metadata)
        {
            Json = metadata?.ToString() ?? "{}";
        }

        public string Json { get; }

        public static PDFProperties CreateFrom(JObject metadata)
        {
            return new PDFProperties(metadata);
        }

        public override string ToString()
        {
            return Json;
        }
    }
}
