' Reads and writes rollout history records through the remote service. Lookups for a single record
' turn the response into one object by calling FromXml on its XmlElement. Lookups for a list parse
' the response text with FromXmlString. Save sends the record as an XML string and reads back an
' integer. Enum arguments such as the rollout status and the rollout type are sent as their
' integer values. A null server result maps to Nothing for the loads and to 0 for Save.
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers.WebService.DocumentsAndFiles
    Public Class FileRolloutHistory
        Inherits GartaNia.Fundamentals.Model.Providers.DocumentsAndFiles.FileRolloutHistory

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Looks up one record by its id. When the server returns null the caller gets Nothing;
        ''' otherwise the response's XML element becomes a FileRolloutHistory.
        ''' </summary>
        Public Overrides Function LoadByFileRolloutHistoryId(ByVal fileRolloutHistoryId As Integer) As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileRolloutHistoryId", fileRolloutHistoryId)

            response = WebServiceProvider.Execute(Job.FileRolloutHistory_LoadByFileRolloutHistoryId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.DocumentsAndFiles.FileRolloutHistory.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function LoadByStatus(ByVal status As Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus) As Model.GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            ' CInt sends the status as its numeric value rather than its name, so the job receives
            ' the number the enum member holds.
            request.Parameters.Add("status", CInt(status))

            response = WebServiceProvider.Execute(Job.FileRolloutHistory_LoadByStatus, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
                retVal = GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory).FromXmlString(Provider.FileRolloutHistory, response.ToString)

                Return retVal
            End If
        End Function

        ''' <summary>
        ''' Both the file type id and the rollout type, as an integer, go into the request, and the
        ''' records come back as a list parsed with Provider.FileRolloutHistory.
        ''' </summary>
        Public Overrides Function LoadActiveByFileTypeId(fileTypeId As Integer, rolloutType As RolloutType) As Model.GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileTypeId", fileTypeId)
            request.Parameters.Add("rolloutType", CInt(rolloutType))

            response = WebServiceProvider.Execute(Job.FileRolloutHistory_LoadActiveByFileTypeId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim retVal As New GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
                retVal = GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory).FromXmlString(Provider.FileRolloutHistory, response.ToString)

                Return retVal
            End If
        End Function

        ''' <summary>
        ''' Takes the same two parameters as LoadActiveByFileTypeId but returns a single record
        ''' built from the XML element; Nothing means the server had no result.
        ''' </summary>
        Public Overrides Function LoadLastSuccessByFileTypeId(ByVal fileTypeId As Integer, rolloutType As RolloutType) As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileTypeId", fileTypeId)
            request.Parameters.Add("rolloutType", CInt(rolloutType))

            response = WebServiceProvider.Execute(Job.FileRolloutHistory_LoadLastSuccessByFileTypeId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.DocumentsAndFiles.FileRolloutHistory.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' The whole record is serialized with ToXmlString into one parameter. The integer in the
        ''' response text is returned, so a response of "17" gives 17, and a null result gives 0.
        ''' </summary>
        Public Overrides Function Save(ByVal fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory) As Integer
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileRolloutHistory", fileRolloutHistory.ToXmlString)
            response = WebServiceProvider.Execute(Job.FileRolloutHistory_Save, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(response.ToString)
            End If
        End Function

    End Class
End Namespace
