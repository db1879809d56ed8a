Namespace Fundamentals.Enums
    ''' <summary>
    ''' Kind of failure the application server reports in an exception response. The server sends
    ''' the name, which is matched case-insensitively against these member names, so the names are
    ''' what count. Numbered in order of first use.
    ''' </summary>
    Public Enum ServerExceptionType
        OperationNotSupportedException = 0
        CommunicationException = 1
        UserNotLoggedInException = 2
    End Enum
End Namespace
