' Manages the links between document status properties and document statuses through the remote
' service. Delete, Save, SaveListByDocumentStatus and InUseByOtherDocumentStatus each send a
' Provider.Request through WebServiceProvider.Execute. The three loads first check CacheExists and
' use SharedOfflineProvider.DocumentStatusPropertyDocumentStatus when it is true. Otherwise the
' two filtered loads call LoadAll and remove the non-matching links from the returned list on the
' client. Delete and Save name a link by the pair of property id and status id.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class DocumentStatusPropertyDocumentStatus
    Inherits Model.Providers.DocumentStatusPropertyDocumentStatus

#Region "Constructors"

    Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns a strongly typed "Provider" object to the caller.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

#End Region

#Region "Functional methods"

    ''' <summary>
    ''' Deletes a record by documentStatusProperty id and documentstatus id
    ''' </summary>
    Public Overrides Sub Delete(ByVal documentStatusPropertyId As Integer, ByVal documentStatusId As Integer)
      Dim webServiceRequest As New Provider.Request

      ' Both ids are sent together to name one link.
      webServiceRequest.Parameters.Add(NameOf(documentStatusPropertyId), documentStatusPropertyId)
      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      Me.WebServiceProvider.Execute(Job.DeleteDocumentStatusPropertyDocumentStatus, webServiceRequest)

    End Sub

    ''' <summary>
    ''' Returns a collection of items by documentstatus id
    ''' </summary>
    Public Overrides Function LoadByDocumentStatus(ByVal documentStatus As Fundamentals.Model.DocumentStatus) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

      Dim result As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

      If CacheExists Then
        result = SharedOfflineProvider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatus(documentStatus)
      Else

        Dim collection As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
        ' Without a cache, all links are loaded and the ones for other statuses are removed from
        ' that same list.
        collection = LoadAll()

        If collection IsNot Nothing Then
          ' The loop runs from the end so that RemoveAt does not shift items still to be visited.
          ' With status ids 4, 7, 4 and a target of 7, index 2 and then index 0 are removed, and
          ' one link remains.
          For index As Integer = collection.Count - 1 To 0 Step -1
            ' The comparison reads documentStatus.DocumentStatusId, so documentStatus must not be
            ' Nothing, and each link needs its DocumentStatus set.
            If collection(index).DocumentStatus.DocumentStatusId <> documentStatus.DocumentStatusId Then
              collection.RemoveAt(index)
            End If
          Next
        End If

        ' When LoadAll returned Nothing, Nothing is returned here too.
        result = collection
      End If

      Return result

    End Function

    ''' <summary>
    ''' Inserts a record in the database
    ''' </summary>
    Public Overrides Sub Save(ByVal documentStatusPropertyId As Integer, ByVal documentStatusId As Integer)
      Dim webServiceRequest As New Provider.Request

      webServiceRequest.Parameters.Add(NameOf(documentStatusPropertyId), documentStatusPropertyId)
      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      ' No reply is read, so the caller does not learn whether a row was inserted.
      Me.WebServiceProvider.Execute(Job.SaveDocumentStatusPropertyDocumentStatus, webServiceRequest)

    End Sub

    ''' <summary>
    ''' Saves a list of objects
    ''' </summary>
    Public Overrides Sub SaveListByDocumentStatus(ByVal documentStatusId As Integer, ByVal documentStatusPropertyDocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus))
      Dim webServiceRequest As New Provider.Request

      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      ' The whole list is sent as one XML string next to the status id, so the service receives
      ' all links for that status in a single request.
      webServiceRequest.Parameters.Add(NameOf(documentStatusPropertyDocumentStatusList), documentStatusPropertyDocumentStatusList.ToXmlString)
      Me.WebServiceProvider.Execute(Job.SaveListDocumentStatusPropertyDocumentStatusByDocumentStaus, webServiceRequest)

    End Sub

    ''' <summary>
    ''' Checks if the documentstatusproperty is being used by a different documentstatus
    ''' </summary>
    Public Overrides Function InUseByOtherDocumentStatus(ByVal documentStatusPropertyId As GartaNia.Fundamentals.Enums.DocumentStatusProperty, ByVal documentStatusId As Integer) As Boolean
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      ' The enum is sent as its Integer value. The reply text is converted with CBool, so "True"
      ' gives True.
      webServiceRequest.Parameters.Add(NameOf(documentStatusPropertyId), CInt(documentStatusPropertyId))
      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.DocumentStatusPropertyDocumentStatusInUseByOtherDocumentStatus, webServiceRequest)
      Return CBool(webServiceResponse.ToString)

    End Function

    ''' <summary>
    ''' Returns a collection of records by document status property id
    ''' </summary>
    Public Overrides Function LoadByDocumentStatusPropertyId(documentStatusPropertyId As GartaNia.Fundamentals.Enums.DocumentStatusProperty) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

      Dim result As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

      If CacheExists Then
        result = SharedOfflineProvider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatusPropertyId(documentStatusPropertyId)
      Else

        Dim collection As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
        collection = LoadAll()

        If collection IsNot Nothing Then
          For index As Integer = collection.Count - 1 To 0 Step -1
            ' The enum argument is converted with CInt to compare it with the stored Integer id.
            ' The same backward loop keeps only the links for this property.
            If collection(index).DocumentStatusProperty.DocumentStatusPropertyId <> CInt(documentStatusPropertyId) Then
              collection.RemoveAt(index)
            End If
          Next
        End If

        result = collection
      End If

      Return result

    End Function

    ''' <summary>
    ''' Returns a collection of all objects
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

      If CacheExists Then
        Return SharedOfflineProvider.DocumentStatusPropertyDocumentStatus.LoadAll()
      Else

        Dim webServiceRequest As New Provider.Request
        Dim webServiceResponse As Provider.Response
        Dim resultList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

        webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadAllDocumentStatusPropertyDocumentStatus, webServiceRequest)

        ' A null reply returns Nothing rather than an empty list, and both filtered loads pass
        ' that through unchanged.
        If webServiceResponse.ServerReturnedNull Then Return Nothing
        resultList = New GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
        resultList = GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus).FromXmlString(Me.Provider.DocumentStatusPropertyDocumentStatus, webServiceResponse.ToString)

        Return resultList

      End If

    End Function

#End Region

  End Class

End Namespace
