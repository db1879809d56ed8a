' Reads and saves document status properties through the remote service. When CacheExists is true,
' LoadAll and LoadById answer from SharedOfflineProvider.DocumentStatusProperty instead. Without a
' cache, LoadById fetches the full list through LoadAll and filters it locally, so there is no
' service call by id. Save sends the property as XML and reads no reply.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class DocumentStatusProperty
    Inherits Model.Providers.DocumentStatusProperty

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
        ' CType throws InvalidCastException if the stored provider is not a WebService.Provider.
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

#End Region

#Region "Functional methods"

    ''' <summary>
    ''' Returns all document status properties
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusProperty)

      If CacheExists Then
        Return SharedOfflineProvider.DocumentStatusProperty.LoadAll()

      Else

        Dim webServiceRequest As New Provider.Request
        Dim webServiceResponse As Provider.Response
        Dim resultList As GartaNiaObjectList(Of Model.DocumentStatusProperty)

        webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadAllDocumentStatusProperty, webServiceRequest)

        ' A null reply returns Nothing rather than an empty list, and LoadById checks for that.
        If webServiceResponse.ServerReturnedNull Then Return Nothing
        resultList = New GartaNiaObjectList(Of Model.DocumentStatusProperty)
        resultList = GartaNiaObjectList(Of Model.DocumentStatusProperty).FromXmlString(Me.Provider.DocumentStatusProperty, webServiceResponse.ToString)

        Return resultList

      End If

    End Function

    ''' <summary>
    ''' Returns a documentstatus property by id
    ''' </summary>
    Public Overrides Function LoadById(documentStatusPropertyId As Integer) As Model.DocumentStatusProperty

      Dim documentStatusProperty As GartaNia.Fundamentals.Model.DocumentStatusProperty

      If CacheExists Then
        documentStatusProperty = SharedOfflineProvider.DocumentStatusProperty.LoadById(documentStatusPropertyId)
      Else

        Dim myList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentStatusProperty)
        ' Without a cache, every property is fetched on each lookup.
        myList = LoadAll()

        ' A nonzero match count is treated as True. With properties 1 and 4 loaded, asking for 4
        ' returns that entry and asking for 9 returns Nothing.
        If myList IsNot Nothing AndAlso myList.Where(Function(t) t.DocumentStatusPropertyId = documentStatusPropertyId).Count Then
          documentStatusProperty = myList.Where(Function(t) t.DocumentStatusPropertyId = documentStatusPropertyId).First
        Else
          documentStatusProperty = Nothing
        End If

      End If

      Return documentStatusProperty

    End Function

    ''' <summary>
    ''' Saves a document status property object
    ''' </summary>
    Public Overrides Sub Save(ByVal documentStatusProperty As Model.DocumentStatusProperty)
      Dim webServiceRequest As New Provider.Request

      ' The whole object is sent as XML under the key "documentStatusProperty".
      webServiceRequest.Parameters.Add(NameOf(documentStatusProperty), documentStatusProperty.ToXmlString)
      Me.WebServiceProvider.Execute(Job.SaveDocumentStatusProperty, webServiceRequest)

    End Sub


#End Region

  End Class

End Namespace
