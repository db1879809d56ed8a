Namespace Permission
    ''' <summary>
    ''' Remembers, per user, report and function, the answer of the report permission check
    ''' (P.HasPermission on the Report table). Clear drops every answer.
    ''' </summary>
    Public NotInheritable Class ReportPermissionCache

        Private Shared ReadOnly _Results As New Dictionary(Of String, Boolean)
        Private Shared ReadOnly _SyncObject As New Object()

        Private Sub New()
        End Sub

        Public Shared Function HasPermission(provider As Fundamentals.Model.Provider, reportId As Integer, functionId As Fundamentals.Enums.[Function]) As Boolean
            If provider Is Nothing Then Return False
            Dim key As String = provider.UserId.ToString & "_" & reportId.ToString & "_" & CInt(functionId).ToString
            SyncLock _SyncObject
                If _Results.ContainsKey(key) Then Return _Results(key)
            End SyncLock

            Dim result As Boolean = P.HasPermission(Fundamentals.Enums.TableId.Report, reportId, functionId, provider, False)

            SyncLock _SyncObject
                If Not _Results.ContainsKey(key) Then _Results.Add(key, result)
            End SyncLock
            Return result
        End Function

        Public Shared Sub Clear()
            SyncLock _SyncObject
                _Results.Clear()
            End SyncLock
        End Sub

    End Class
End Namespace
