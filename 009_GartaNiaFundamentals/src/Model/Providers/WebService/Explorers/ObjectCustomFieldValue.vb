' Reads and writes a record's custom field values through the web-service Provider, sending the
' record id and table id with each request. LoadByObjectId parses the response text into a list of
' values. Save sends one field's value and raw value and does not read the response.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Explorers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports ExplorerFramework
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers.ObjectCustomFields
Imports GartaNiaWriterHelper

Namespace Model.Providers.WebService.Explorers
    Public Class ObjectCustomFieldValue
        Inherits Model.Providers.Explorers.ObjectCustomFieldValue

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' The arguments go out under the short keys rId and tId, which must match the names the
        ''' server reads for this job.
        ''' </summary>
        Public Overrides Function LoadByObjectId(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue)
            Dim request As New Provider.Request
            request.Parameters.Add("rId", recordId)
            request.Parameters.Add("tId", tableId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ObjectCustomFieldValue_LoadByObjectId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue)
            ' A non-null response is turned into a list by FromXmlString from the response text,
            ' with the provider's ObjectCustomFieldValue member passed in.
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue).FromXmlString(Provider.ObjectCustomFieldValue, response.ToString)
        End Function

        ''' <summary>
        ''' Sends the field name, value and raw value under fN, v and rV alongside the same rId and
        ''' tId keys that LoadByObjectId uses; the result of Execute is not kept.
        ''' </summary>
        Public Overrides Function Save(recordId As Integer, tableId As TableId, fieldName As String, value As String, rawValue As String) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("rId", recordId)
            request.Parameters.Add("tId", tableId)
            request.Parameters.Add("fN", fieldName)
            request.Parameters.Add("v", value)
            request.Parameters.Add("rV", rawValue)
            WebServiceProvider.Execute(Job.ObjectCustomFieldValue_Save, request)
        End Function
    End Class
End Namespace
