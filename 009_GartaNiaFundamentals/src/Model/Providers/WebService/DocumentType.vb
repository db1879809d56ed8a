' Loads and changes document types through the web service, and uses the shared offline provider
' instead for the cache-aware reads when CacheExists is true. LoadAll is the one full fetch behind
' LoadByDocumentTypeId, LoadAgendaItemType and LoadAllAllowed, which then filter in memory. The
' mail, daily-mail, archiving and registration lists skip the cache check and always ask the
' server. Each server call builds a Request with named parameters, runs one Job and parses the
' reply, turning a null reply into Nothing, False or 0.
Imports CommonClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService

Public Class DocumentType
  Inherits GartaNia.Fundamentals.Model.Providers.DocumentType

  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the base Provider to the web service Provider; the cast throws InvalidCastException if
  ''' another provider kind was given.
  ''' </summary>
  Public ReadOnly Property WebServiceProvider() As Provider
    Get
      Return CType(Provider, Provider)
    End Get
  End Property

  ''' <summary>
  ''' No cache check is made here, so this list always comes from the server.
  ''' </summary>
  Public Overrides Function LoadWithMailList() As GartaNiaObjectList(Of Model.DocumentType)
    Dim request As Provider.Request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_LoadWithMailList, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentType)()
    ' Parses the reply text into a list, handing FromXmlString the DocumentType provider.
    Return GartaNiaObjectList(Of Model.DocumentType).FromXmlString(Provider.DocumentType, resp.ToString())
  End Function

  Public Overrides Function LoadWithDailyMail() As GartaNiaObjectList(Of Model.DocumentType)
    Dim request As Provider.Request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_LoadWithDailyMail, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentType)()
    Return GartaNiaObjectList(Of Model.DocumentType).FromXmlString(Provider.DocumentType, resp.ToString())

  End Function

  Public Overrides Function LoadByDocumentTypeId(documentTypeId As Integer, Optional loadRelatedStatuses As Boolean = True) As Model.DocumentType
    ' loadRelatedStatuses reaches only the offline provider. The web path returns items exactly as
    ' LoadAll parsed them.
    If CacheExists Then Return SharedOfflineProvider.DocumentType.LoadByDocumentTypeId(documentTypeId, loadRelatedStatuses)

    Dim list = LoadAll()
    ' Gives Nothing when LoadAll gave Nothing or no item matches. Otherwise the second query
    ' returns the first item with the id.
    If list Is Nothing OrElse list.Where(Function(t) t.DocumentTypeId = documentTypeId).Count = 0 Then Return Nothing
    Return list.Where(Function(t) t.DocumentTypeId = documentTypeId).First()
  End Function

  Public Overrides Function LoadAgendaItemType() As Model.DocumentType
    If CacheExists Then Return SharedOfflineProvider.DocumentType.LoadAgendaItemType()


    Dim allPossibleTypes As GartaNiaObjectList(Of Model.DocumentType) = LoadAll()
    If allPossibleTypes Is Nothing Then Return Nothing
    ' Picks the first type whose usage is Agenda, or Nothing if there is none.
    Return allPossibleTypes.Where(Function(t) t.DocumentTypeUsage = DocumentTypeUsage.Agenda).FirstOrDefault()
  End Function

  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentType)
    ' When a cache exists, the offline provider answers and no request is sent.
    If CacheExists Then Return SharedOfflineProvider.DocumentType.LoadAll()

    Dim request As Provider.Request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_LoadAll, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentType)()
    Return GartaNiaObjectList(Of Model.DocumentType).FromXmlString(Provider.DocumentType, resp.ToString())

  End Function

  Public Overrides Function LoadAllForArchiving() As GartaNiaObjectList(Of Model.DocumentType)
    Dim request As Provider.Request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_LoadAllForArchiving, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentType)()
    Return GartaNiaObjectList(Of Model.DocumentType).FromXmlString(Provider.DocumentType, resp.ToString())

  End Function

  Public Overrides Function LoadAllAllowed(Optional loadDocumentStatuses As Boolean = True) As GartaNiaObjectList(Of Model.DocumentType)
    ' loadDocumentStatuses is passed only to the offline provider. The web path ignores it.
    If CacheExists Then Return SharedOfflineProvider.DocumentType.LoadAllAllowed(loadDocumentStatuses)

    Dim all = LoadAll()

    ' The permission pass runs only when ArePermissionsAllowed returns True. Any type whose
    ' HasPermission is False is then removed.
    If all IsNot Nothing AndAlso Model.DocumentType.ArePermissionsAllowed() Then
      'Naðla og eyða þeim sem ekki hafa aðgang
      For i As Integer = all.Count - 1 To 0 Step -1
        If all(i).HasPermission = False Then
          all.RemoveAt(i)
        End If
      Next
    End If

    'Remove all non document types
    If all IsNot Nothing Then
      ' Both passes walk backwards so that RemoveAt never shifts an unvisited item. With three
      ' items, removing index 1 moves the old index 2 down to 1, and a forward loop would then
      ' step past it.
      For i As Integer = all.Count - 1 To 0 Step -1
        ' Only Regular usage survives, so the Agenda type returned by LoadAgendaItemType never
        ' appears in this list.
        If all(i).DocumentTypeUsage <> DocumentTypeUsage.Regular Then all.RemoveAt(i)
      Next
    End If

    ' Returns the same list LoadAll built, filtered in place, or Nothing if LoadAll gave Nothing.
    Return all
  End Function

  Public Overrides Function InUse(documentTypeId As Integer) As Boolean
    Dim request = New Provider.Request()
    request.Parameters.Add("documentTypeId", documentTypeId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_InUse, request)

    If resp.ServerReturnedNull Then
      Return False
    End If

    Return CBool(resp.ToString)
  End Function

  Public Overrides Sub Delete(documentTypeId As Integer)
    Dim request = New Provider.Request()
    ' The parameter keys are what each job reads on the server. Renaming one, such as
    ' "DocumentTypeId", changes what the server receives.
    request.Parameters.Add("DocumentTypeId", documentTypeId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_Delete, request)
  End Sub

  Public Overrides Function Save(documentType As Model.DocumentType) As Integer
    Dim request = New Provider.Request()
    ' The whole document type is sent as XML text produced by ToXmlString.
    request.Parameters.Add("DocumentType", documentType.ToXmlString())
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_Save, request)

    If resp.ServerReturnedNull Then
      Return 0
    End If

    ' The reply text goes through CInt, and non-numeric text throws InvalidCastException.
    Return CInt(resp.ToString)
  End Function

  Public Overrides Function CheckName(id As Integer, name As String) As Boolean
    Dim request = New Provider.Request()
    ' The id and the candidate name go to the server together, and the server's reply text is
    ' converted with CBool.
    request.Parameters.Add("id", id)
    request.Parameters.Add("name", name)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_CheckName, request)

    If resp.ServerReturnedNull Then
      Return False
    End If

    Return CBool(resp.ToString)
  End Function

  Public Overrides Function LoadByDocumentFlowTypeId(documentTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentType)
    Throw New NotImplementedException("LoadByDocumentFlowTypeId")
  End Function

  Public Overrides Function LoadDocumentRegistrationTypesByFileTypeId(fileTypeId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.DocumentType)
    Dim request = New Provider.Request()
    request.Parameters.Add("fileTypeId", fileTypeId)
    ' checkPermissions is only forwarded to the server. No permission filtering is done on the
    ' returned list here.
    request.Parameters.Add("checkPermissions", checkPermissions)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentType_LoadDocumentRegistrationTypesByFileTypeId, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentType)()

    Return GartaNiaObjectList(Of Model.DocumentType).FromXmlString(Provider.DocumentType, resp.ToString())
  End Function
End Class

End Namespace
