' Stands in for the jobs of the GartaNia application server behind the client's offline work (the
' take-offline, update-offline and synchronise buttons): the documents of a file, and those of them
' marked offline (isOffline on the Document record, which the client's document save writes), read
' from the Document records of the data file.
Partial Public Class JobHandler

    ''' <summary>
    ''' The offline jobs of RunJob's Select.
    ''' </summary>
    Private Function RunOfflineJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Dim inFile = _Data.Records("Document").Where(Function(r) CStr(r.Attribute("fileId")) = Argument(p, "fileId") AndAlso CStr(r.Attribute("deleted")) <> "1")
        Select Case name
            Case "LoadAllOnlineDocumentsInFile"
                Return ListAnswer(inFile)
            Case "LoadAllMarkedOfflineInFile"
                Return ListAnswer(inFile.Where(Function(r) {"1", "true"}.Contains(If(CStr(r.Attribute("isOffline")), "").ToLowerInvariant())))
        End Select
        Return Nothing
    End Function

End Class
