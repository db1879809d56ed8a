// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
namespace Adobe.PDFServicesSDK
{
    /// <summary>
    /// What an operation needs to reach the service. The operations take it as an
    /// InternalExecutionContext, the one implementation.
    /// </summary>
    public abstract class ExecutionContext
    {
    }
}
