// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
namespace Adobe.PDFServicesSDK.core.auth
{
    /// <summary>
    /// Gives the API key and the bearer token that HttpBaseRequest puts on each request.
    /// </summary>
    public interface IAuthenticator
    {
        string GetApiKey();

        SessionToken GetSessionToken();

        SessionToken RefreshSessionToken();
    }

    public class SessionToken
    {
        public SessionToken(string accessToken)
        {
            AccessToken = accessToken;
        }

        public string AccessToken { get; }
    }
}
