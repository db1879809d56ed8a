/*
 * Login methods, implicitly numbered 0 to 2 in declaration order.
 */
namespace SigningEnums
{
    public enum NemLogInType
    {
        NemIdWithOtp,
        NemIdCodeFile,
        MitId
    }
}
