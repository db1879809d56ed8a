/*
 * Feedback progress; None is 0 and therefore the default value.
 */
namespace SigningEnums
{
    public enum FeedbackStatus
    {
        None = 0,
        AllCompleted,
        OnlyRateCompleted
    }
}
