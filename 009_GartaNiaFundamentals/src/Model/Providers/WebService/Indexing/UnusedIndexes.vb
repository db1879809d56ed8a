' Relays unused index analysis to the web service. RunAnalyzer asks the service to analyze indexes
' and returns the result list, rebuilt from XML. SetUnusedSent and SaveUsedIndexes report back to
' the service and return nothing. The shared provider is the only state.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Indexing
    Public Class UnusedIndexes
        Inherits GartaNia.Fundamentals.Model.Providers.Indexing.UnusedIndexes

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' selectOnly defaults to False and is sent as a raw Boolean; Nothing is returned when the
        ''' server answers null.
        ''' </summary>
        Public Overrides Function RunAnalyzer(Optional ByVal selectOnly As Boolean = False) As GartaNiaObjectList(Of Model.Indexing.UnusedIndexes)
            Dim request As New Provider.Request
            request.Parameters.Add("selectOnly", selectOnly)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Indexing_UnusedIndexes_RunAnalyzer, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' Each parsed entry is bound to Provider.UnusedIndexes.
                Return GartaNiaObjectList(Of Model.Indexing.UnusedIndexes).FromXml(Me.Provider.UnusedIndexes, resp.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' indexesJSON is forwarded unchanged under the key "indexes", so its format is whatever
        ''' the service expects; sent defaults to True.
        ''' </summary>
        Public Overrides Sub SetUnusedSent(ByVal indexesJSON As String, Optional ByVal sent As Boolean = True)
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("indexes", indexesJSON)
            request.Parameters.Add("sent", sent)
            WebServiceProvider.Execute(Job.Indexing_UnusedIndexes_SetSent, request)
        End Sub

        ''' <summary>
        ''' The index name and installation id go in one request per call, so recording several
        ''' indexes takes several round trips.
        ''' </summary>
        Public Overrides Sub SaveUsedIndexes(ByVal indexName As String, ByVal installationId As Integer)
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("indexName", indexName)
            request.Parameters.Add("installationId", installationId)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.Indexing_UnusedIndexes_SaveUsedIndexes, request)
            If resp.ServerReturnedNull Then
                Return
            End If
        End Sub
    End Class
End Namespace
