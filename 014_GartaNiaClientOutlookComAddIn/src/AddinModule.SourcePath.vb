' The overload of GetSourcePath that the ribbon callbacks use with the window (context) a ribbon
' control was used in, which the first commit lacks.
Partial Public Class AddinModule

    ''' <summary>
    ''' The full path of the document shown in the window context (a Word or Visio window, an Excel
    ''' window, a PowerPoint document window), and whether it is read-only. A window that shows no
    ''' document of its own gives the path of the host's active document (GetSourcePath).
    ''' </summary>
    Public Function GetSourcePath(ByVal context As Object, ByRef isReadOnly As Boolean) As String
        If context Is Nothing Then Return GetSourcePath(isReadOnly)
        Try
            Dim document As Object = Nothing
            Select Case Me.HostType
                Case AddinExpress.MSO.ADXOfficeHostApp.ohaWord, AddinExpress.MSO.ADXOfficeHostApp.ohaVisio
                    document = context.Document
                Case AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
                    document = context.Parent
                Case AddinExpress.MSO.ADXOfficeHostApp.ohaPowerPoint
                    document = context.Presentation
            End Select
            If document Is Nothing Then Return GetSourcePath(isReadOnly)
            isReadOnly = CBool(document.ReadOnly)
            Return GartaNia.Client.UserInterface.OneDrive.CheckOutPathConverter.NormalizeOfficeDocumentPath(CStr(document.Path), CStr(document.Name))
        Catch ex As Exception
            ' A window of another kind (an Outlook explorer or inspector) has none of these members.
            Return GetSourcePath(isReadOnly)
        End Try
    End Function

End Class
