Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class File

        Public Overrides Function CreateReport(fileId As Integer, reportTemplateId As Integer, cultureName As String, ByRef errorMessage As String) As GartaNia.Fundamentals.Model.Document
            Throw New NotImplementedException("CreateReport is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function CreateLinkToDNO(fileId As Integer, action As GartaNia.Fundamentals.Enums.TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String
            Throw New NotImplementedException("CreateLinkToDNO is not implemented in DatabaseProvider")
        End Function



        Public Overrides Function CreateLinkToDNO(file As GartaNia.Fundamentals.Model.File, action As GartaNia.Fundamentals.Enums.TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String
            Throw New NotImplementedException("CreateLinkToDNO is not implemented in DatabaseProvider")
        End Function

        ''' <summary>
        ''' Sets the status of every file in the comma-separated id list through the one-file
        ''' SaveStatus. The result holds the files whose status was not saved, with the reason.
        ''' </summary>
        Public Overrides Function SaveStatus(fileIds As String, newStatusId As Integer, Optional callerSource As GartaNia.Fundamentals.Enums.CallerSource = GartaNia.Fundamentals.Enums.CallerSource.General) As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, String)
            Dim failed As New GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, String)
            If String.IsNullOrEmpty(fileIds) Then Return failed
            For Each idText As String In fileIds.Split(","c)
                Dim fileId As Integer
                If Not Integer.TryParse(idText.Trim(), fileId) Then Continue For
                Try
                    If Not SaveStatus(fileId, newStatusId, callerSource) AndAlso Not failed.ContainsKey(fileId) Then
                        failed.Add(fileId, "The status was not saved")
                    End If
                Catch ex As Exception
                    If Not failed.ContainsKey(fileId) Then failed.Add(fileId, ex.Message)
                End Try
            Next
            Return failed
        End Function

    End Class
End Namespace
