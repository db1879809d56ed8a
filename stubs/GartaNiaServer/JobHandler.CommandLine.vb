' Stands in for the jobs of the GartaNia application server that the client's command-line starts
' send: the document record of a number (to locate, show or open), compared without regard to case
' as the database does (the client lowers the command line's value); the files whose regarding
' identity (a CPR or CVR number, identityValue) is the one searched for.
Partial Public Class JobHandler

    ''' <summary>
    ''' The command-line jobs of RunJob's Select.
    ''' </summary>
    Private Function RunCommandLineJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "LoadDocumentsByNumber"
                Return ObjectAnswer(_Data.Records("Document").FirstOrDefault(Function(d) String.Equals(CStr(d.Attribute("number")), P_(p, "number").Trim(), StringComparison.OrdinalIgnoreCase)))
            Case "LoadFilesByRegardingIdentity"
                Return ListAnswer(_Data.Records("File").Where(Function(f) CStr(f.Attribute("identityValue")) = P_(p, "identity")))
        End Select
        Return Nothing
    End Function

End Class
