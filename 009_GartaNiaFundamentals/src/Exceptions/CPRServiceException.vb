' Top-level message-only exception in the Exceptions namespace; its constructor just forwards the
' text.
Namespace Exceptions
Public Class CPRServiceException
  Inherits Exception

  Public Sub New(ByVal message As String)
    MyBase.New(message)
  End Sub

End Class
End Namespace
