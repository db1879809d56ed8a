' Plain data holder with the same two properties and types as CheckInFileResult.
Namespace WebServiceClient.Dto
Public Class CheckInResult
    Public Property FileSize As Long

    Public Property ImageFileSize As String

End Class
End Namespace
