// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
namespace Adobe.PDFServicesSDK.core
{
    /// <summary>
    /// An operation of the service, run once with Execute.
    /// </summary>
    public interface IOperation<T>
    {
        T Execute(ExecutionContext context);
    }
}
