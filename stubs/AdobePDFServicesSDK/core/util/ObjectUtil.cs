// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;

namespace Adobe.PDFServicesSDK.core.util
{
    public static class ObjectUtil
    {
        public static bool IsNull(object value)
        {
            return value == null;
        }

        public static void RequireNonNull(object value, string message)
        {
            if (value == null)
            {
                throw new ArgumentNullException(null, message);
            }
        }
    }
}
