' Serves document flow response types either from a shared offline cache or from the web service.
' When CacheExists is true, both loaders delegate to
' SharedOfflineProvider.DocumentFlowResponseType. Otherwise LoadAll fetches the whole list, and
' LoadByDocumentFlowTypeId filters it in memory. Delete, Save and SaveAll always go to the web
' service, and DeleteByDocumentFlowTypeId throws NotImplementedException.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentFlowResponseType
        Inherits Fundamentals.Model.Providers.DocumentFlowResponseType

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadByDocumentFlowTypeId(ByVal documentFlowTypeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType)
            ' Checked first so a cached copy answers without any server request.
            If CacheExists Then
                Return SharedOfflineProvider.DocumentFlowResponseType.LoadByDocumentFlowTypeId(documentFlowTypeId)
            Else
                ' Without a cache the whole list is fetched and filtered here, because no per-type
                ' Job is sent.
                Dim all As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType) = Me.LoadAll
                ' A match is required before the list is built, so no match yields Nothing, not an
                ' empty list. For example, types with flow ids 1, 1 and 2 give a one-item list for
                ' 2 and Nothing for 3.
                If all IsNot Nothing AndAlso all.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId).Count <> 0 Then
                    Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType)
                    result.AddRange(all.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId))
                    Return result
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Overrides Sub DeleteByDocumentFlowTypeId(ByVal documentFlowTypeId As Integer)
            ' Always throws; nothing is sent to the server.
            Throw New NotImplementedException
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType)
            ' LoadAll checks the cache itself, so calling it directly also prefers the cached
            ' copy.
            If CacheExists Then
                Return SharedOfflineProvider.DocumentFlowResponseType.LoadAll()
            Else
                Dim request As New Provider.Request
                Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowResponseTypeList, request)

                If response.ServerReturnedNull Then
                    Return Nothing
                Else
                    Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType)
                    ' Parses the reply string with FromXmlString using the provider's
                    ' DocumentFlowResponseType member; a null reply gives Nothing.
                    Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType).FromXmlString(Me.Provider.DocumentFlowResponseType, response.ToString())
                End If
            End If
        End Function

        Public Overrides Sub Delete(ByVal responseId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("responseId", responseId)
            WebServiceProvider.Execute(Job.DeleteDocumentFlowResponseType, request)
        End Sub

        Public Overrides Function Save(ByVal documentFlowResponseType As Fundamentals.Model.DocumentFlowResponseType) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowResponseType", documentFlowResponseType.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentFlowResponseType, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CType(response.ToString(), Integer)
            End If
        End Function

        Public Overrides Function SaveAll(ByVal documentFlowResponseTypeList As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowResponseType)) As Boolean
            Dim request As New Provider.Request
            ' The whole list is serialized into one parameter and saved in a single Job.
            request.Parameters.Add("documentFlowResponseTypeList", documentFlowResponseTypeList.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentFlowResponseTypeList, request)
            If response.ServerReturnedNull Then
                ' A null reply reads as False; otherwise the text is converted to Boolean, and
                ' non-Boolean text raises InvalidCastException.
                Return False
            Else
                Return CType(response.ToString(), Boolean)
            End If
        End Function

    End Class

End Namespace
