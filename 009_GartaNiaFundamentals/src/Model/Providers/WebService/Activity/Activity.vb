' Fetches the change history of one document from the web service. The single method packs its
' filter flags and record limit into a request, runs the activity job through the web service
' provider and parses the XML reply into a list of activities.
Namespace Model.Providers.Webservice.Activity
Public Class Activity : Inherits GartaNia.Fundamentals.Model.Providers.Activity.Activity

#Region " Constructors "

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Casts the base Provider to the web service Provider type; a provider of another type makes
    ''' CType throw InvalidCastException.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
        Get
            Return CType(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
        End Get
    End Property
#End Region

#Region " LoadActivitiesByFiletId "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Provides a list of activities for a given document. The activities contain the history of the changes made to the document.
    ''' </summary>
    ''' ----------------------------------------------------------------------------- 
    Public Overrides Function LoadActivitiesByFiletId _
    (ByVal documentId As Integer, _
     Optional ByVal selectDocuments As Boolean = True, _
     Optional ByVal selectNotes As Boolean = True, _
     Optional ByVal selectConversations As Boolean = True, _
     Optional ByVal selectDocumentShortcut As Boolean = True, _
     Optional ByVal selectDocumentIngoings As Boolean = True, _
     Optional ByVal selectDocumentOutgoings As Boolean = True, _
     Optional ByVal selectDocumentInternals As Boolean = True, _
     Optional ByVal selectDocumentWorkingDocument As Boolean = True, _
     Optional ByVal selectDocumentNone As Boolean = True, _
     Optional ByVal maxRecordsToGet As Integer = 50 _
     ) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Activity)

        ' Each flag and the limit are sent under fixed parameter names, which the server job has
        ' to read by those exact names. All flags default to True and the limit to 50, so a call
        ' with only a document id asks for every category, up to 50 records.
        Dim request As New Provider.Request
        request.Parameters.Add("documentId", documentId)
        request.Parameters.Add("selectDocuments", selectDocuments)
        request.Parameters.Add("selectNotes", selectNotes)
        request.Parameters.Add("selectConversations", selectConversations)
        request.Parameters.Add("selectDocumentShortcut", selectDocumentShortcut)
        request.Parameters.Add("selectDocumentIngoings", selectDocumentIngoings)
        request.Parameters.Add("selectDocumentOutgoings", selectDocumentOutgoings)
        request.Parameters.Add("selectDocumentInternals", selectDocumentInternals)
        request.Parameters.Add("selectDocumentWorkingDocument", selectDocumentWorkingDocument)
        request.Parameters.Add("selectDocumentNone", selectDocumentNone)
        request.Parameters.Add("maxRecordsToGet", maxRecordsToGet)

        Dim response As Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.Activity_LoadActivitiesByFiletId, request)
        ' A null server reply gives Nothing, not an empty list, so callers must handle both
        ' results.
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim dataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Activity)()
            ' Parses the whole reply text as a list, with the provider's Activity entry passed in
            ' to build each item.
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Activity).FromXmlString(Me.Provider.Activity, response.ToString())
        End If
    End Function
#End Region

End Class
End Namespace
