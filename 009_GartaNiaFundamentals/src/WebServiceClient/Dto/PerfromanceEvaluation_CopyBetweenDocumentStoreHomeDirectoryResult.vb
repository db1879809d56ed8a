' Plain data holder for an error message, a PC name and an Integer evaluation result.
Namespace WebServiceClient.Dto
Public Class PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryResult
    Public Property ErrorMsg As String
    Public Property PcName As String
    Public Property EvaluationResult As Integer
End Class
End Namespace
