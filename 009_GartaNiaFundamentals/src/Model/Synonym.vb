' Represents one word in the synonym store, together with its related words and three
' change-tracking lists for related synonyms added, deleted or edited. Loading, name checks,
' saving and deletion go through provider.Synonym. ToXml and FromXml carry the same data as XML
' attributes and named child lists. The four list properties create empty lists on first read, so
' callers never see Nothing, yet the XML writer works on the backing fields to tell an untouched
' list from an empty one.
Imports System.Xml

Namespace Model
  Public Class Synonym : Inherits GartaNiaObject

    ''' <summary>
    ''' Left Nothing until a getter or setter touches it; ToXml writes a list only when its field is
    ''' not Nothing.
    ''' </summary>
    Private _RelatedSynonyms As GartaNiaObjectList(Of Synonym)
    Private _AddedSynonyms As GartaNiaObjectList(Of Synonym)
    Private _DeletedSynonyms As GartaNiaObjectList(Of Synonym)
    Private _EditedSynonyms As GartaNiaObjectList(Of Synonym)

#Region "Constructors"

    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Shared factory that throws ArgumentNullException when provider is Nothing, before
    ''' constructing.
    ''' </summary>
    Public Overloads Shared Function Create(ByVal provider As Provider) As Synonym
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New Synonym(provider)
    End Function

#End Region '  Constructors

#Region "Properties"

    Public Property SynonymId As Integer
    Public Const Word_MaxLength As Integer = 255
    Public Property Word As String

    ''' <summary>
    ''' Each of the four list getters creates and keeps an empty list, so even a read makes the
    ''' field non-null. Assigning Nothing resets the field until the next read.
    ''' </summary>
    Public Property RelatedSynonyms As GartaNiaObjectList(Of Synonym)
      Get
        If _RelatedSynonyms Is Nothing Then
          _RelatedSynonyms = New GartaNiaObjectList(Of Synonym)
        End If
        Return _RelatedSynonyms
      End Get
      Set(value As GartaNiaObjectList(Of Synonym))
        _RelatedSynonyms = value
      End Set
    End Property

    Public Property AddedSynonyms As GartaNiaObjectList(Of Synonym)
      Get
        If _AddedSynonyms Is Nothing Then
          _AddedSynonyms = New GartaNiaObjectList(Of Synonym)
        End If
        Return _AddedSynonyms
      End Get
      Set(value As GartaNiaObjectList(Of Synonym))
        _AddedSynonyms = value
      End Set
    End Property

    Public Property DeletedSynonyms As GartaNiaObjectList(Of Synonym)
      Get
        If _DeletedSynonyms Is Nothing Then
          _DeletedSynonyms = New GartaNiaObjectList(Of Synonym)
        End If
        Return _DeletedSynonyms
      End Get
      Set(value As GartaNiaObjectList(Of Synonym))
        _DeletedSynonyms = value
      End Set
    End Property

    Public Property EditedSynonyms As GartaNiaObjectList(Of Synonym)
      Get
        If _EditedSynonyms Is Nothing Then
          _EditedSynonyms = New GartaNiaObjectList(Of Synonym)
        End If
        Return _EditedSynonyms
      End Get
      Set(value As GartaNiaObjectList(Of Synonym))
        _EditedSynonyms = value
      End Set
    End Property

#End Region '  Properties

#Region "Methods"

    ''' <summary>
    ''' Builds on the base element and adds synonymId and word as attributes. Each non-null list
    ''' becomes a child element under its own name, so a created but empty list is still written
    ''' while an untouched one is omitted.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(result, "synonymId", SynonymId)
      SetAttribute(result, "word", Word)

      If _RelatedSynonyms IsNot Nothing Then
        _RelatedSynonyms.ToXml(result, "relatedSynonyms")
      End If

      If _AddedSynonyms IsNot Nothing Then
        _AddedSynonyms.ToXml(result, "addedSynonyms")
      End If

      If _DeletedSynonyms IsNot Nothing Then
        _DeletedSynonyms.ToXml(result, "deletedSynonyms")
      End If

      If _EditedSynonyms IsNot Nothing Then
        _EditedSynonyms.ToXml(result, "editedSynonyms")
      End If

      Return result
    End Function

    Public Overloads Shared Function FromXml(ByVal provider As Provider,
                                             ByVal currentElement As XmlElement) As Synonym
      ' The element name must equal the class name, Synonym; otherwise an ArgumentException
      ' reports the expected and actual names.
      If currentElement.Name <> GetType(Synonym).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Synonym).Name, currentElement.Name))

      Dim result As New Synonym(provider)

      With result
        ' The Synonym ID
        .SynonymId = GetInteger(currentElement, "synonymId")

        ' The Synonym title
        .Word = GetString(currentElement, "word")

        ' Fill the referenced related synonyms.
        If currentElement("relatedSynonyms") IsNot Nothing Then
          ' provider.Synonym is reached only when a list element exists. Lists without an element
          ' keep Nothing fields and read back as empty lists.
          .RelatedSynonyms = GartaNiaObjectList(Of Model.Synonym).FromXml(provider.Synonym, currentElement, "relatedSynonyms")
        End If

        ' Fill the related synonyms that were added since the last Export.
        If currentElement("addedSynonyms") IsNot Nothing Then
          .AddedSynonyms = GartaNiaObjectList(Of Model.Synonym).FromXml(provider.Synonym, currentElement, "addedSynonyms")
        End If

        ' Fill the related synonyms that were deleted since the last Export.
        If currentElement("deletedSynonyms") IsNot Nothing Then
          .DeletedSynonyms = GartaNiaObjectList(Of Model.Synonym).FromXml(provider.Synonym, currentElement, "deletedSynonyms")
        End If

        ' Fill the related synonyms that were edited since the last Export.
        If currentElement("editedSynonyms") IsNot Nothing Then
          .EditedSynonyms = GartaNiaObjectList(Of Model.Synonym).FromXml(provider.Synonym, currentElement, "editedSynonyms")
        End If
      End With
      Return result
    End Function

    ''' <summary>
    ''' Starts from the base clone, then gives the copy its own new related list filled with clones
    ''' of each related synonym, so nested related synonyms are cloned too.
    ''' </summary>
    Public Overloads Function Clone() As Synonym
      Dim result As Synonym = CType(MyBase.Clone(), Synonym)

      result.RelatedSynonyms = New GartaNiaObjectList(Of Synonym)

      For Each aRelatedSynonym As Synonym In RelatedSynonyms
        result.RelatedSynonyms.Add(aRelatedSynonym.Clone())
      Next

      ' Resets the change lists on the copy, so it starts with no recorded changes and its getters
      ' hand out fresh empty lists. Reading RelatedSynonyms above also creates an empty list on
      ' the source if it had none.
      result.AddedSynonyms = Nothing

      result.DeletedSynonyms = Nothing

      result.EditedSynonyms = Nothing

      Return result
    End Function

    Public Function CheckName() As Boolean
      Return Provider.Synonym.CheckName(SynonymId, Word)
    End Function

    ''' <summary>
    ''' The id returned by the provider replaces SynonymId on this object, so a new synonym receives
    ''' its stored id here.
    ''' </summary>
    Public Function Save() As Integer
      SynonymId = Provider.Synonym.Save(Me)
      Return SynonymId
    End Function

    ''' <summary>
    ''' Deletes by the current SynonymId and leaves the object itself unchanged.
    ''' </summary>
    Public Overloads Sub Delete()
      Provider.Synonym.Delete(SynonymId)
    End Sub

    Public Overloads Shared Sub Delete(ByVal provider As Provider, ByVal synonymId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.Synonym.Delete(synonymId)
    End Sub

    Public Overloads Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Synonym)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.Synonym.LoadAll()
    End Function

    Public Overloads Shared Function LoadByWord(ByVal provider As Provider, ByVal word As String) As GartaNiaObjectList(Of Synonym)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.Synonym.LoadByWord(word)
    End Function

    Public Overloads Shared Function LoadById(ByVal provider As Provider, ByVal synonymId As Integer) As Synonym
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.Synonym.LoadById(synonymId)
    End Function

    Public Overrides Sub Reload()

    End Sub

#End Region '  Methods

  End Class

End Namespace
