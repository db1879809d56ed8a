' Stands in for the jobs of the GartaNia application server that the activity edit dialogs of the
' Workflow Studio (040) send: the saved database connections of the SQL activity (listed, and saved
' from the connection form) and the attachment types (MIME subtypes) of the attachment activity,
' kept as DatabaseConnection and AttachmentType records of the data file.
Partial Public Class JobHandler

    ''' <summary>
    ''' The activity dialogs' jobs of RunJob's Select.
    ''' </summary>
    Private Function RunActivityEditorJob(ByVal name As String, ByVal p As Dictionary(Of String, String)) As String
        Select Case name
            Case "Load_DatabaseConnections_10611002"
                Return ListAnswer(_Data.Records("DatabaseConnection"))
            Case "Save_DatabaseConnection_10611001"
                Return StoreRecord(FirstObject(Argument(p, "dbConnection")), "connectionId").ToString()
            Case "AttachmentType_LoadAll"
                Return ListAnswer(_Data.Records("AttachmentType"))
        End Select
        Return Nothing
    End Function

End Class
