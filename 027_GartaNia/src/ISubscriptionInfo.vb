''' <summary>
''' Defines read-write CPR, ErrMsg and Subscribed properties that implementing classes must provide.
''' </summary>
Public Interface ISubscriptionInfo
    Property CPR As String
    Property ErrMsg As String
    Property Subscribed As Boolean
End Interface
