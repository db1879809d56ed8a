' Stands in for the job of the GartaNia application server that the Outlook add-in's save wizard
' sends when it shows a mail: where this very mail (by its e-mail key: sender, recipients, subject
' and a number of its own) was filed before, read from the destinations the wizard saved
' (SaveEmailDestinationLog, JobHandler.Import.vb). Nothing when it was not filed yet.
Partial Public Class JobHandler

    ''' <summary>
    ''' The add-in's mail-destination job of RunJob's Select.
    ''' </summary>
    Private Function RunMailDestinationJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "LoadEmailDestinationLogByEmailKey"
                ' Each destination is kept under the name of its kind (DestinationLogFile, ...FileFolder, ...DailyMail).
                Return ObjectAnswer({"DestinationLogFile", "DestinationLogFileFolder", "DestinationLogDailyMail"}.SelectMany(Function(kind) _Data.Records(kind)).
                                    LastOrDefault(Function(r) CStr(r.Attribute("emailKey")) = Argument(p, "emailKey")))
        End Select
        Return Nothing
    End Function

End Class
