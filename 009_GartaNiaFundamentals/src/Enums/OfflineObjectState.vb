Namespace Enums

    ''' <summary>
    ''' Where an object sent to the offline store comes from. ServerObject (0) is an object as the
    ''' server holds it; no caller names another state.
    ''' </summary>
    Public Enum OfflineObjectState
        ServerObject = 0
    End Enum

End Namespace
