' Plain data holder for six email fields, all strings; even EmailSentDate stays unparsed text.
Namespace WebServiceClient.Dto
Public Class EmailProperties
    Public Property EmailSubject As String
    Public Property EmailSender As String
    Public Property EmailRecipient As String
    Public Property EmailCc As String
    Public Property EmailBcc As String
    Public Property EmailSentDate As String
End Class
End Namespace
