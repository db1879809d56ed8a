' Top-level message-only exception whose constructor passes the text to Exception.
Namespace Exceptions
Public Class ExternalPublishException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
