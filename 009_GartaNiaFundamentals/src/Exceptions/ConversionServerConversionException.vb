' Top-level exception in the Exceptions namespace carrying only the message its constructor
' receives.
Namespace Exceptions
Public Class ConversionServerConversionException
  Inherits Exception

  Public Sub New(ByVal message As String)
    MyBase.New(message)
  End Sub

End Class
End Namespace
