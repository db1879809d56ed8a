' Holds the state of one web-editing session on a document: the document, version and user ids, a
' token, counters for locks, unlocks, gets and puts, and the times of those events. Outside this
' assembly, instances come from Create, FromXml or the provider's loaders, because the constructor
' is Friend. ToXml and FromXml use the same attribute names, so writing an object and reading it
' back restores every property. The shared Load, Delete and Save methods reject a Nothing provider
' and then forward to provider.WebEditedDocument. The instance Save and Delete keep
' WebEditedDocumentId in step with what the provider returns or removes.
Imports System.Runtime.CompilerServices
Imports System.Xml

Namespace Model.Web
  Public Class WebEditedDocument
    Inherits GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

    ''' <summary>
    ''' Key of the stored record; the instance Save overwrites it and the instance Delete resets it
    ''' to 0.
    ''' </summary>
    Public Property WebEditedDocumentId As Integer
    Public Property DocumentId As Integer
    Public Property DocumentVersionId As Integer
    Public Property UserId As Integer

    Public Const TokenMaxLength As Integer = 40
    Public Property Token As String
    Public Property Locks As Integer
    Public Property Unlocks As Integer
    Public Property Puts As Integer
    Public Property Gets As Integer

    Public Property RequestAgain As Boolean
    Public Property HeadProceeded As Date

    Public Property Created As Date
    Public Property FirstLocked As Date
    Public Property LastLocked As Date
    Public Property FirstUnlocked As Date
    Public Property LastUnlocked As Date

    Public Property Obsolete As Boolean

    ''' <summary>
    ''' Unlike FromXml, this checks the provider before constructing, so a Nothing provider fails
    ''' here with ArgumentNullException rather than later.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As WebEditedDocument
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      Return New WebEditedDocument(provider)
    End Function

    ''' <summary>
    ''' Overrides the base member with an empty body, so calling Reload leaves every property
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' The base class creates the element, and each property is then added as an attribute; the
    ''' names here must match the ones FromXml reads, or a round trip loses that value.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "webEditedDocumentId", WebEditedDocumentId)
      SetAttribute(element, "documentId", DocumentId)
      SetAttribute(element, "userId", UserId)
      SetAttribute(element, "documentVersionId", DocumentVersionId)
      SetAttribute(element, "token", Token)
      SetAttribute(element, "locks", Locks)
      SetAttribute(element, "unlocks", Unlocks)
      SetAttribute(element, "gets", Gets)
      SetAttribute(element, "puts", Puts)
      SetAttribute(element, "requestAgain", RequestAgain)
      SetAttribute(element, "headProceeded", HeadProceeded)
      SetAttribute(element, "created", Created)
      SetAttribute(element, "firstLocked", FirstLocked)
      SetAttribute(element, "firstUnlocked", FirstUnlocked)
      SetAttribute(element, "lastLocked", LastLocked)
      SetAttribute(element, "lastUnlocked", LastUnlocked)
      SetAttribute(element, "obsolete", Obsolete)

      Return element
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WebEditedDocument
      ' Only an element whose tag equals the class name passes: <WebEditedDocument ...> is
      ' accepted, while <Document ...> throws ArgumentException. A Nothing element raises
      ' NullReferenceException on .Name, and the provider is not checked here.
      If (currentElement.Name <> GetType(WebEditedDocument).Name) Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(WebEditedDocument).Name}. Was {currentElement.Name}.")

      ' Each attribute is read under the same name ToXml wrote. ToXml lists firstLocked before
      ' firstUnlocked, and FromXml follows that order, so the sequence differs from the property
      ' declarations without any effect.
      Dim webEditedDocument As New WebEditedDocument(provider) With {
        .WebEditedDocumentId = GetInteger(currentElement, "webEditedDocumentId"),
        .DocumentId = GetInteger(currentElement, "documentId"),
        .UserId = GetInteger(currentElement, "userId"),
        .DocumentVersionId = GetInteger(currentElement, "documentVersionId"),
        .Token = GetString(currentElement, "token"),
        .Locks = GetInteger(currentElement, "locks"),
        .Unlocks = GetInteger(currentElement, "unlocks"),
        .Gets = GetInteger(currentElement, "gets"),
        .Puts = GetInteger(currentElement, "puts"),
        .RequestAgain = GetBoolean(currentElement, "requestAgain"),
        .HeadProceeded = GetDate(currentElement, "headProceeded"),
        .Created = GetDate(currentElement, "created"),
        .FirstLocked = GetDate(currentElement, "firstLocked"),
        .FirstUnlocked = GetDate(currentElement, "firstUnlocked"),
        .LastLocked = GetDate(currentElement, "lastLocked"),
        .LastUnlocked = GetDate(currentElement, "lastUnlocked"),
        .Obsolete = GetBoolean(currentElement, "obsolete")
      }

      Return webEditedDocument
    End Function

#Region "Load"
    ''' <summary>
    ''' Loads all obsolete DocumentEdits
    ''' </summary>
    ''' <param name="provider">provider</param>
    ''' <returns>obsolete DocumentEdits</returns>
    Public Overloads Shared Function LoadObsolete(ByVal provider As Provider) As GartaNiaObjectList(Of WebEditedDocument)
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      ' The provider decides which records count as obsolete; this method adds only the null
      ' check.
      Return provider.WebEditedDocument.LoadObsoleteEditedDocuments()
    End Function

    ''' <summary>
    ''' Loads all correct DocumentEdits
    ''' </summary>
    ''' <param name="provider">provider</param>
    ''' <returns>correct DocumentEdits</returns>
    Public Overloads Shared Function LoadCorrectEditedDocuments(ByVal provider As Provider) As GartaNiaObjectList(Of WebEditedDocument)
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      Return provider.WebEditedDocument.LoadCorrectEditedDocuments()
    End Function

    ''' <summary>
    ''' Loads the latest DocumentEdit by token
    ''' </summary>
    ''' <param name="provider">provider</param>
    ''' <param name="token">token</param>
    ''' <returns>latest DocumentEdit by token</returns>
    Public Overloads Shared Function LoadByToken(ByVal provider As Provider, ByVal token As String) As WebEditedDocument
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      ' The token is passed through unchanged, so Nothing or an empty string reaches the provider
      ' as given.
      Return provider.WebEditedDocument.LoadByToken(token)
    End Function

    ''' <summary>
    ''' Loads the latest DocumentEdit by documentId
    ''' </summary>
    ''' <param name="provider">provider</param>
    ''' <param name="documentId">documentId</param>
    ''' <returns>latest DocumentEdit by documentId</returns>
    Public Overloads Shared Function LoadLatestByDocumentId(ByVal provider As Provider, ByVal documentId As Integer) As WebEditedDocument
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      ' Selecting the latest record among several for the same document is left to the provider.
      Return provider.WebEditedDocument.LoadLatestByDocumentId(documentId)
    End Function
#End Region

#Region "Delete"
    Public Overloads Shared Sub Delete(ByVal provider As Provider, ByVal webEditedDocumentId As Integer)
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      provider.WebEditedDocument.Delete(webEditedDocumentId)
    End Sub

    Public Overloads Sub Delete()
      ' Uses the Provider held by the instance, with no null check here. The id is reset only
      ' after the provider call returns, so if the delete throws, the object keeps its id.
      Provider.WebEditedDocument.Delete(WebEditedDocumentId)
      WebEditedDocumentId = 0
    End Sub

    Public Overloads Shared Sub DeleteObsoleteEditedDocuments(ByVal provider As Provider)
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      ' Unlike LoadObsolete, this removes the obsolete records instead of returning them.
      provider.WebEditedDocument.DeleteObsoleteEditedDocuments()
    End Sub
#End Region

#Region "Save"
    Public Overloads Shared Function Save(ByVal provider As Provider, ByVal webEditedDocument As WebEditedDocument) As Integer
      If (provider Is Nothing) Then Throw New ArgumentNullException(NameOf(provider))
      ' Returns the id from the provider but does not write it back into webEditedDocument; a
      ' caller who needs the object updated must assign WebEditedDocumentId itself, as the
      ' instance Save does.
      Return provider.WebEditedDocument.Save(webEditedDocument)
    End Function

    Public Overloads Sub Save()
      ' Storing the returned id makes a later Delete or Save on this instance address the same
      ' record. For example, a new object saved with id 0 that gets 17 back will delete record 17.
      WebEditedDocumentId = Provider.WebEditedDocument.Save(Me)
    End Sub
#End Region

  End Class

End Namespace
