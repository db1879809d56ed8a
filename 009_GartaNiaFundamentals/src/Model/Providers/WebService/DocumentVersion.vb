' Forwards document version operations to the web service. Each method packs its arguments into a
' Request, runs one Job on the provider and turns the reply into a version, a list, a number, a
' flag or text. None of these methods consults the offline cache. Single versions are built by
' Model.DocumentVersion.FromXml from the reply's XML element, and lists by
' GartaNiaObjectList.FromXmlString from its text, both given this instance's Provider. LoadActive
' is the one call that runs its request on a cloned provider, which it disposes right after the
' request.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports SigningEnums

Namespace Model.Providers.WebService

Public Class DocumentVersion
  Inherits Providers.DocumentVersion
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
  ''' Sends the document id and version number to the MakeActive job. A null reply gives False;
  ''' otherwise the reply text goes through CBool.
  ''' </summary>
  Public Overrides Function DocumentVersion_MakeActive(documentId As Integer, version As Integer) As Boolean

    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)
    request.Parameters.Add("version", version)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_MakeActive, request)

    If resp.ServerReturnedNull Then
      Return False
    Else
      Return CBool(resp.ToString())
    End If

  End Function

  ''' <summary>
  ''' A single version is rebuilt from the reply's XML element, and a null reply gives Nothing.
  ''' </summary>
  Public Overrides Function LoadById(id As Integer) As Model.DocumentVersion
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("id", id)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_LoadById, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Return Model.DocumentVersion.FromXml(Provider, resp.ToXmlElement())
  End Function

  Public Overrides Function LoadActive(documentId As Integer) As Model.DocumentVersion
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)

    ' Ef fleiri en einn WEBERVICE skrá eru notaðar og sendar samtímis þá detta sumar úr XML tengingunni.
    ' Til að minnka þessa hættu þá afritum við Provider instancið notum það.
    Dim safeProvider As Provider = WebServiceProvider.Clone()
    ' If Clone returns Nothing, the request runs on the instance's own provider instead.
    If safeProvider Is Nothing Then
      safeProvider = WebServiceProvider
    End If
    ' resp starts as Nothing. If Execute throws, the exception propagates after the Finally block
    ' runs, so the lines after it are never reached with a missing response.
    Dim resp As Provider.Response = Nothing
    Try
      resp = safeProvider.Execute(Job.DocumentVersion_LoadActive, request)
    Finally
      ' The Finally block disposes whichever provider ran Execute, including when Execute throws.
      If safeProvider IsNot Nothing Then
        safeProvider.Dispose()
      End If
      safeProvider = Nothing
    End Try

    If resp.ServerReturnedNull Then Return Nothing
    ' The reply is parsed with this instance's Provider, not the copy that was just disposed.
    Return Model.DocumentVersion.FromXml(Provider, resp.ToXmlElement())

  End Function

  Public Overrides Function LoadLatest(documentId As Integer) As Model.DocumentVersion
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_LoadLatest, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Return Model.DocumentVersion.FromXml(Provider, resp.ToXmlElement())
  End Function

  ''' <summary>
  ''' majorVersion and minorVersion are ByRef outputs. On a null reply both keep whatever values the
  ''' caller passed in.
  ''' </summary>
  Public Overrides Sub GetNextVersion(documentId As Integer, ByRef majorVersion As Integer, ByRef minorVersion As Integer, actionType As ActionType)
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)
    ' The enum is sent as its integer value, not its name.
    request.Parameters.Add("actionType", CInt(actionType))
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_GetNextVersion, request)

    If Not resp.ServerReturnedNull Then
      ' Both numbers are read by element name from the reply's XML through GetInteger.
      majorVersion = GetInteger(resp.ToXmlElement, "majorVersion")
      minorVersion = GetInteger(resp.ToXmlElement, "minorVersion")
    End If

  End Sub

  Public Overrides Function LoadDraft(documentId As Integer) As Model.DocumentVersion

    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)
    ' A draft is fetched by document id, and a null reply gives Nothing.
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_LoadDraft, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Return Model.DocumentVersion.FromXml(Provider, resp.ToXmlElement())
  End Function

  Public Overrides Function LoadAll(documentId As Integer) As GartaNiaObjectList(Of Model.DocumentVersion)
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_LoadAll, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentVersion)()
    ' Parses the reply text into a version list, handing FromXmlString the DocumentVersion
    ' provider.
    Return GartaNiaObjectList(Of Model.DocumentVersion).FromXmlString(Provider.DocumentVersion, resp.ToString())

  End Function

  Public Overrides Function LoadAllForDocumentDataMove() As GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove)
    Dim request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_LoadAllForDocumentDataMove, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove)()
    ' The DocumentVersionForDocumentDataMove provider is handed to the parser, so the list holds
    ' that type rather than plain versions.
    Return GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove).FromXmlString(Provider.DocumentVersionForDocumentDataMove, resp.ToString())

  End Function

  Public Overrides Sub UpdateDocumentData(idListDividedByComma As String)
    Dim request As Provider.Request = New Provider.Request()
    ' The ids travel as one string, for example "4,9,12", and are not split or checked here.
    request.Parameters.Add("idListDividedByComma", idListDividedByComma)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_UpdateDocumentData, request)
  End Sub

  Public Overrides Sub Delete(documentVersionId As Integer, queueEntryId As Integer)
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    request.Parameters.Add("queueEntryId", queueEntryId)
    ' Both the version id and queueEntryId go to the Delete job, and the reply is not read.
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_Delete, request)
  End Sub

  Public Overrides Sub SaveLatestVersionSize(documentId As Integer, size As Long)
    Throw New NotImplementedException("SaveLatestVersionSize")
  End Sub

  Public Overrides Function SaveCertifiedBySigning(documentVersionId As Integer, signingType As SigningType) As Integer
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    ' The signing type is sent as its integer value. The reply goes through CInt, and a null reply
    ' gives 0.
    request.Parameters.Add("signingType", CInt(signingType))
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_SaveCertifiedBySigning, request)

    If resp.ServerReturnedNull Then
      Return 0
    End If

    Return CInt(resp.ToString)
  End Function

  Public Overrides Function Save(documentVersion As Model.DocumentVersion) As Integer
    Dim request As Provider.Request = New Provider.Request()
    ' The whole version is sent as XML text from ToXmlString. The reply goes through CInt, for
    ' example "17" gives 17.
    request.Parameters.Add("documentVersion", documentVersion.ToXmlString())
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_Save, request)

    If resp.ServerReturnedNull Then
      Return 0
    End If

    Return CInt(resp.ToString)
  End Function

  Public Overrides Sub DeleteAll(documentId As Integer)
    Throw New NotImplementedException("WebService provider shouldn't call DeleteAll method for this object type")
  End Sub

  Public Overrides Sub SaveDescription(documentVersionId As Integer, description As String, Optional replaceAllDescription As Boolean = False)
    Dim request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    request.Parameters.Add("description", description)
    ' replaceAllDescription is always sent, as False when the caller leaves the default.
    request.Parameters.Add("replaceAllDescription", replaceAllDescription)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_SaveDescription, request)
  End Sub

  Public Overrides Function VerifyDocumentVersion(documentVersionId As Integer) As Boolean
    Dim request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_VerifyDocumentVersion, request)

    ' The reply text is converted directly with CBool, with no ServerReturnedNull check first.
    Return CBool(resp.ToString)
  End Function

  Public Overrides Sub MakeDraft(documentVersion As Model.DocumentVersion)
    Dim request = New Provider.Request()
    request.Parameters.Add("documentVersion", documentVersion.ToXmlString)
    ' This overload sends the whole serialized version to job MakeDraft1. The overload below sends
    ' only the id, the action as an integer and the merge flag to MakeDraft2.
    Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_MakeDraft1, request)
  End Sub

  Public Overrides Sub MakeDraft(documentVersionId As Integer, actionId As DocumentVersionLogAction, mergeRequired As Boolean)
    Dim request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    request.Parameters.Add("actionId", CInt(actionId))
    request.Parameters.Add("mergeRequired", mergeRequired)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_MakeDraft2, request)
  End Sub

  Public Overrides Function Publish(documentVersionId As Integer, actionId As DocumentVersionLogAction, mergeRequired As Boolean, changedOnDocumentFlow As Boolean) As Integer
    Dim request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    request.Parameters.Add("actionId", CInt(actionId))
    request.Parameters.Add("mergeRequired", mergeRequired)
    request.Parameters.Add("changedOnDocumentFlow", changedOnDocumentFlow)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_Publish, request)

    ' Publish converts the reply text with CInt directly, so non-numeric text throws
    ' InvalidCastException.
    Return CInt(resp.ToString)
  End Function

  Public Overrides Function Rollback(documentVersionId As Integer, actionType As Enums.ActionType, description As String) As String
    Dim request = New Provider.Request()
    request.Parameters.Add("documentVersionId", documentVersionId)
    request.Parameters.Add("actionType", CInt(actionType))
    request.Parameters.Add("description", description)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_Rollback, request)

    If resp.ServerReturnedNull Then
      ' A null reply gives String.Empty; otherwise the caller gets the raw reply text unchanged.
      Return String.Empty
    End If

    Return resp.ToString()
  End Function

  Public Overrides Function LoadLatestPublishFromLog(documentId As Integer) As Model.DocumentVersion
    Dim request As Provider.Request = New Provider.Request()
    request.Parameters.Add("documentId", documentId)
    ' Asks the LoadLatestPublishFromLog job for one version by document id. A null reply gives
    ' Nothing.
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentVersion_LoadLatestPublishFromLog, request)

    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Return Model.DocumentVersion.FromXml(Provider, resp.ToXmlElement())
  End Function

End Class

''' <summary>
''' Only hands the provider to its base constructor and adds no web calls of its own.
''' </summary>
Public Class DocumentVersionForDocumentDataMove
  Inherits Providers.DocumentVersionForDocumentDataMove
  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

End Class

End Namespace
