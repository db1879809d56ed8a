Namespace WebServiceClient.Dto
''' <summary>
''' Reply of the document store's ProccessImage call. No caller reads a field of it yet, so it
''' holds none; the JSON reply is accepted as it comes.
''' </summary>
Public Class ProccessImageResult
End Class
End Namespace
