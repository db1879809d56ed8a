' Serves document statuses through the remote service. LoadById, LoadAll and
' LoadAvailableStatusList first check CacheExists, and when it is true they answer from
' SharedOfflineProvider.DocumentStatus instead. Saves, deletes, the unique-status reset and the
' two Boolean checks always go to the service through WebServiceProvider.Execute, using a Job
' value and a Provider.Request of named parameters. LoadById has no service call of its own. It
' and LoadAvailableStatusList fetch the full list with LoadAll and work on it locally. The Boolean
' checks map a null reply to False and otherwise convert the response text with CBool.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class DocumentStatus
    Inherits Model.Providers.DocumentStatus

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
    ''' Resets the unique status of the document status property id
    ''' </summary>
    Public Overrides Sub ResetUniqueStatus(documentStatusPropertyId As GartaNia.Fundamentals.Enums.DocumentStatusProperty)
      Dim webServiceRequest As New Provider.Request

      ' The property is sent as its Integer value, and no reply is read.
      webServiceRequest.Parameters.Add(NameOf(documentStatusPropertyId), CInt(documentStatusPropertyId))
      Me.WebServiceProvider.Execute(Job.ResetUniqueDocumentStatus, webServiceRequest)

    End Sub

    ''' <summary>
    ''' Sets the documentStatusId as deleted
    ''' </summary>
    Public Overrides Sub Delete(documentStatusId As Integer)
      Dim webServiceRequest As New Provider.Request

      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      ' Only the id is sent, and no reply is read.
      Me.WebServiceProvider.Execute(Job.DeleteDocumentStatus, webServiceRequest)

    End Sub

    ''' <summary>
    ''' Tests if the documentStatusId is in use
    ''' </summary>
    Public Overrides Function InUse(documentStatusId As Integer) As Boolean

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.DocumentStatusInUse, webServiceRequest)

      ' A null reply counts as not in use. Otherwise CBool converts the response text, so "True"
      ' gives True.
      If webServiceResponse.ServerReturnedNull Then
        Return False
      Else
        Return CBool(webServiceResponse.ToString)
      End If

    End Function

    ''' <summary>
    ''' Checks the status name of the documentStatusId
    ''' </summary>
    Public Overrides Function CheckName(documentStatusId As Integer, status As String) As Boolean

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(documentStatusId), documentStatusId)
      webServiceRequest.Parameters.Add(NameOf(status), status)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.CheckDocumentStatusName, webServiceRequest)

      ' A null reply gives False. Otherwise the text is converted with CBool.
      If webServiceResponse.ServerReturnedNull Then
        Return False
      Else
        Return CBool(webServiceResponse.ToString)
      End If

    End Function

    ''' <summary>
    ''' Returns a document status object by document status id
    ''' </summary>
    Public Overrides Function LoadById(documentStatusId As Integer) As Model.DocumentStatus

      Dim documentStatus As GartaNia.Fundamentals.Model.DocumentStatus

      ' When a cache exists, the offline provider answers and no service call is made.
      If CacheExists Then
        documentStatus = SharedOfflineProvider.DocumentStatus.LoadById(documentStatusId)
      Else
        Dim myList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentStatus)
        ' Without a cache, the whole list is loaded and searched here, so each call fetches every
        ' status.
        myList = LoadAll()

        ' The match count is used as a condition, so any nonzero count is True. With statuses 1, 2
        ' and 3 loaded, asking for 2 returns that status and asking for 5 leaves Nothing. If
        ' several entries shared an id, First would take the earliest one in list order.
        If myList IsNot Nothing AndAlso myList.Where(Function(t) t.DocumentStatusId = documentStatusId).Count Then
          documentStatus = myList.Where(Function(t) t.DocumentStatusId = documentStatusId).First
        Else
          documentStatus = Nothing
        End If

      End If

      Return documentStatus

    End Function

    ''' <summary>
    ''' Returns all document status
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatus)

      If CacheExists Then
        ' When a cache exists, the offline provider's list is returned and the service is not
        ' called.
        Return SharedOfflineProvider.DocumentStatus.LoadAll()
      Else

        Dim webServiceRequest As New Provider.Request
        Dim webServiceResponse As Provider.Response


        webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadAllDocumentStatus, webServiceRequest)

        ' A null reply returns Nothing, which the IsNot Nothing test in LoadById handles.
        If webServiceResponse.ServerReturnedNull Then Return Nothing
        Dim resultList As New GartaNiaObjectList(Of Model.DocumentStatus)

        ' FromXmlString deserializes the list and receives Me.Provider.DocumentStatus as the
        ' provider.
        Return GartaNiaObjectList(Of Model.DocumentStatus).FromXmlString(Me.Provider.DocumentStatus, webServiceResponse.ToString)
      End If

    End Function


    ''' <summary>
    ''' Saves a document status object
    ''' </summary>
    Public Overrides Function Save(documentStatus As Model.DocumentStatus) As Integer
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response


      webServiceRequest.Parameters.Add(NameOf(documentStatus), documentStatus.ToXmlString)

      webServiceResponse = Me.WebServiceProvider.Execute(Job.SaveDocumentStatus, webServiceRequest)

      ' The response text is taken as the saved record's id. CInt throws if it is not a number.
      Return CInt(webServiceResponse.ToString)

    End Function

    ''' <summary>
    ''' Returns a list of available document status
    ''' </summary>
    Public Overrides Function LoadAvailableStatusList(document As Model.Document) As GartaNiaObjectList(Of Model.DocumentStatus)

      Dim result As GartaNiaObjectList(Of Model.DocumentStatus)

      If CacheExists Then
        result = SharedOfflineProvider.DocumentStatus.LoadAvailableStatusList(document)
      Else

        Dim collection As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentStatus)
        collection = LoadAll()

        ' The full list from LoadAll goes, with the document and Provider, to the model's
        ' SelectAvailableStatuses, which does the choosing. That list is Nothing when the service
        ' replied null.
        result = GartaNia.Fundamentals.Model.DocumentStatus.SelectAvailableStatuses(Provider, document, collection)
      End If

      Return result

    End Function

    ''' <summary>
    ''' This load and the one below throw NotImplementedException whenever they are called on this
    ''' provider.
    ''' </summary>
    Public Overrides Function LoadByDocumentTypeId(documentTypeId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.DocumentStatus)
      Throw New NotImplementedException("LoadByDocumentTypeId")
    End Function

    Public Overrides Function LoadByDocumentFlowTypeId(documentTypeId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.DocumentStatus)
      Throw New NotImplementedException("LoadByDocumentFlowTypeId")
    End Function
#End Region

  End Class
End Namespace
