' Manages records of elements published to external sites by forwarding each operation to the
' server through the web-service Provider. Each method packs its ids, table ids, serialized
' objects or keys into a Provider.Request and runs it under its own Job. Single elements come back
' through ExternalPublishedElement.FromXml on the response XML, lists through
' GartaNiaObjectList.FromXmlString on the response text, and Save and ResolvePublishAsName from
' the response text. Every method that reads a response checks ServerReturnedNull first and
' returns Nothing then, while Delete, DeleteByElement and Unpublish only send their request.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports ExplorerFramework
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports GartaNia.Fundamentals.Model.Providers.ExternalPublish

Namespace Model.Providers.Webservice
    ''' <summary>
    ''' Keeps no fields of its own; every operation goes through the provider given to the base
    ''' constructor.
    ''' </summary>
    Public Class ExternalPublishedElement
        Inherits Model.Providers.ExternalPublish.ExternalPublishedElement


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Public recast of the base Provider to the web-service Provider so Execute can be called;
        ''' CType throws InvalidCastException if the base holds another provider type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property


        ''' <summary>
        ''' Deletes by the element's own id, whereas DeleteByElement identifies it by record, table
        ''' and site.
        ''' </summary>
        Public Overrides Sub Delete(id As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            WebServiceProvider.Execute(Job.ExternalPublishedElement_Delete, request)
        End Sub

        ''' <summary>
        ''' Targets the published element for one record of one table on one site, the same key
        ''' triple that LoadByElement uses.
        ''' </summary>
        Public Overrides Sub DeleteByElement(recordId As Integer, tableId As TableId, externalPublishSiteId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            WebServiceProvider.Execute(Job.ExternalPublishedElement_DeleteByElement, request)
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Dim request As New Provider.Request
            ' No parameters are added, so the job alone tells the server what to load.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_LoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement).FromXmlString(Provider.ExternalPublishedElement, response.ToString)
        End Function

        ''' <summary>
        ''' Returns Nothing when the server reports no element for the id; otherwise it returns the
        ''' element rebuilt from the response XML with the provider attached.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer) As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_LoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadByElement(recordId As Integer, tableId As TableId, externalPublishSiteId As Integer) As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement
            Dim request As New Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_LoadByElement, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.FromXml(Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Sends the element as XML and returns the response text converted to Integer, so a
        ''' response of "17" gives 17. A null result gives 0, the Integer value of Nothing, and
        ''' non-numeric text throws InvalidCastException during conversion.
        ''' </summary>
        Public Overrides Function Save(externalPublishedElement As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("externalPublishedElement", externalPublishedElement.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_Save, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return response.ToString
        End Function

        ''' <summary>
        ''' The whole search query is serialized with ToXmlString and nothing is filtered on this
        ''' side; the matches come back as response text for the list factory.
        ''' </summary>
        Public Overrides Function LoadFiltered(searchQuery As GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Dim request As New Provider.Request
            request.Parameters.Add("searchQuery", searchQuery.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_LoadFiltered, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement).FromXmlString(Provider.ExternalPublishedElement, response.ToString)
        End Function

        ''' <summary>
        ''' ignorePermissions is forwarded unchanged, so any permission check is left to the server.
        ''' </summary>
        Public Overrides Function LoadByRecordId(recordId As Integer, tableId As TableId, ignorePermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Dim request As New Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("ignorePermissions", ignorePermissions)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_LoadByRecordId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement).FromXmlString(Provider.ExternalPublishedElement, response.ToString)
        End Function

        ''' <summary>
        ''' Returns the server's response text as the name; a null result gives Nothing rather than
        ''' text.
        ''' </summary>
        Public Overrides Function ResolvePublishAsName(documentId As Integer, externalPublishSiteId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_ResolvePublishAsName, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return response.ToString
        End Function

        ''' <summary>
        ''' Sends the item's id and table, the target site, the destination node as XML and the
        ''' encryption key as given. It returns the published element rebuilt from the response XML,
        ''' or Nothing on a null result.
        ''' </summary>
        Public Overrides Function Publish(itemId As Integer, itemTableId As TableId, externalPublishSiteId As Integer, externalPublishNode As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode, encryptionKey As String) As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement
            Dim request As New Provider.Request
            request.Parameters.Add("itemId", itemId)
            request.Parameters.Add("itemTableId", itemTableId)
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            request.Parameters.Add("externalPublishNode", externalPublishNode.ToXmlString)
            request.Parameters.Add("encryptionKey", encryptionKey)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_Publish, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.FromXml(Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' The access token is always added, even when the caller omits it and the optional default
        ''' applies, so the server always receives the key.
        ''' </summary>
        Public Overrides Sub Unpublish(id As Integer, Optional graphAPIAccessToken As String = "")
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("graphAPIAccessToken", graphAPIAccessToken)
            WebServiceProvider.Execute(Job.ExternalPublishedElement_Unpublish, request)
        End Sub

        ''' <summary>
        ''' Keyed by the element id, it sends an encryption key as Publish does and an optional
        ''' token as Unpublish does. It returns the element rebuilt from the response XML, or
        ''' Nothing on a null result.
        ''' </summary>
        Public Overrides Function Republish(id As Integer, encryptionKey As String, Optional graphAPIAccessToken As String = "") As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("encryptionKey", encryptionKey)
            request.Parameters.Add("graphAPIAccessToken", graphAPIAccessToken)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishedElement_Republish, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.FromXml(Provider, response.ToXmlElement)
        End Function
    End Class
End Namespace
