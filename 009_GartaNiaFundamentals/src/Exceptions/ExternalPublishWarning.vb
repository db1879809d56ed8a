' Derives from Exception despite its Warning name, carrying only a message.
Namespace Exceptions
Public Class ExternalPublishWarning
  Inherits Exception

  Public Sub New(ByVal message As String)
    MyBase.New(message)
  End Sub

End Class
End Namespace
