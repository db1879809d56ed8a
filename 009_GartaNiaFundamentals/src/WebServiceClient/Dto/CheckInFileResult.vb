' Plain data holder pairing a numeric FileSize (Long) with an ImageFileSize kept as a String.
Namespace WebServiceClient.Dto
Public Class CheckInFileResult
    Public Property FileSize As Long
    Public Property ImageFileSize As String
End Class
End Namespace
