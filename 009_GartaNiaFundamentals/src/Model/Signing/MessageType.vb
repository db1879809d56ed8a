Namespace Model.Signing
    ''' <summary>
    ''' Kind of a signing message, stored as its number ("messageType"). No caller names a member,
    ''' so only the unset value is listed.
    ''' </summary>
    Public Enum MessageType
        None = 0
    End Enum
End Namespace
