' Describes one document version to be indexed: where its file lives (store path, store alias,
' version path) and which kind of extraction is wanted. Unlike DocumentIndexData, it round-trips
' through XML attributes. FullPath locates the source file. DocumentImageDataPath builds the path
' of the zipped extraction output from the version path's base name plus a suffix chosen by
' IndexingObjectType. LoadAll and UpdateDictionaryAndLanguage only delegate to
' Provider.DocumentIndexing.
Imports System.Xml

Namespace Model.Indexing
  Public Class DocumentIndexing
    Inherits GartaNiaObject

    ''' <summary>
    ''' Suffixes are appended to the version file name cut just after its last dot, giving names
    ''' such as report.DocumentData.zip.
    ''' </summary>
    Const CONST_DocumentDataZipExtension As String = "DocumentData.zip"
    Const CONST_ImageDataZipExtension As String = "ImageData.zip"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
      ' With Unknown, Extension is empty, so DocumentImageDataPath ends in the bare base name.
      IndexingObjectType = IndexingType.Unknown
    End Sub

    Friend Sub New(provider As Provider, indexingExtensionType As IndexingType)
      ' Chains to the first constructor, which sets Unknown, and then overwrites the type.
      Me.New(provider)
      IndexingObjectType = indexingExtensionType
    End Sub

    Public Overrides Sub Reload()
    End Sub

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim newElement As XmlElement

      newElement = MyBase.ToXml(parentElement)

      SetAttribute(newElement, "title", Title)
      SetAttribute(newElement, "documentId", DocumentId)
      SetAttribute(newElement, "documentVersionId", DocumentVersionId)
      SetAttribute(newElement, "documentVersionPath", DocumentVersionPath)
      SetAttribute(newElement, "documentStorePath", DocumentStorePath)
      SetAttribute(newElement, "documentStoreAlias", DocumentStoreAlias)
      ' Written as the enum's integer and cast back in FromXml, so reordering IndexingType members
      ' changes the meaning of stored values.
      SetAttribute(newElement, "indexingObjectType", CInt(IndexingObjectType))

      Return newElement
    End Function

    Dim _title As String
    Dim _documentId, _documentVersionId As Integer
    Dim _documentVersionPath, _documentStorePath, _documentStoreAlias As String

    Public ReadOnly Property FullPath As String
      Get
        ' Joins store path, then alias folder, then the version's relative path.
        Return Functions.IO.Path.Combine(Me._documentStorePath, Me._documentStoreAlias, Me._documentVersionPath)
      End Get
    End Property

    Public Property Title As String
      Set(value As String)
        _title = value
      End Set
      Get
        Return _title
      End Get
    End Property

    Public Property DocumentId As Integer
      Set(value As Integer)
        _documentId = value
      End Set
      Get
        Return _documentId
      End Get
    End Property

    Public Property DocumentVersionId As Integer
      Set(value As Integer)
        _documentVersionId = value
      End Set
      Get
        Return _documentVersionId
      End Get
    End Property

    Public Property DocumentVersionPath As String
      Set(value As String)
        _documentVersionPath = value
      End Set
      Get
        Return _documentVersionPath
      End Get
    End Property

    Public Property DocumentStorePath As String
      Set(value As String)
        _documentStorePath = value
      End Set
      Get
        Return _documentStorePath
      End Get
    End Property

    Public Property DocumentStoreAlias As String
      Set(value As String)
        _documentStoreAlias = value
      End Set
      Get
        Return _documentStoreAlias
      End Get
    End Property

    Public ReadOnly Property DocumentImageDataPath As String
      Get
        ' LastIndexOf gives -1 when there is no dot, so index becomes 0 and the base name is
        ' empty. For "a/b/report.pdf" the dot is at 10, index is 11, and fileName is
        ' "a/b/report.", which keeps the dot. A Nothing DocumentVersionPath throws
        ' NullReferenceException here.
        Dim index As Integer = DocumentVersionPath.LastIndexOf("."c) + 1

        Dim fileName As String
        If index > 0 Then
          fileName = DocumentVersionPath.Substring(0, index)
        Else
          fileName = String.Empty
        End If
        ' fileName keeps any folder part of DocumentVersionPath, so with TextExtraction
        ' "a/b/report.pdf" yields store/alias/DocumentData plus "a/b/report.DocumentData.zip".
        Return Functions.IO.Path.Combine(Me._documentStorePath, Me._documentStoreAlias, "DocumentData", fileName & Extension)

      End Get
    End Property

    ''' <summary>
    ''' Values 0, 1 and 2 are the integers ToXml writes.
    ''' </summary>
    Public Enum IndexingType
      Unknown
      TextExtraction
      ImageTextExtraction
    End Enum

    Public Property IndexingObjectType As IndexingType

    Private ReadOnly Property Extension As String
      Get
        ' A value outside these three, for example one cast from XML, matches no case, and the
        ' getter returns Nothing, which concatenates as empty.
        Select Case IndexingObjectType
          Case IndexingType.Unknown
            Return String.Empty
          Case IndexingType.TextExtraction
            Return CONST_DocumentDataZipExtension
          Case IndexingType.ImageTextExtraction
            Return CONST_ImageDataZipExtension
        End Select
      End Get

    End Property

    ''' <summary>
    ''' Not written by ToXml or read by FromXml, so it is lost in an XML round trip.
    ''' </summary>
    Public Property DocumentExtension As String

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentIndexing
      ' Rejects any element not named exactly after the class.
      If currentElement.Name <> GetType(DocumentIndexing).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentIndexing).Name, currentElement.Name))
      End If

      ' Builds with the Unknown-type constructor, then sets IndexingObjectType from the attribute;
      ' DocumentExtension stays unset.
      Return New DocumentIndexing(provider) With {
        .Title = GetString(currentElement, "title"),
        .DocumentId = GetInteger(currentElement, "documentId"),
        .DocumentVersionId = GetInteger(currentElement, "documentVersionId"),
        .DocumentVersionPath = GetString(currentElement, "documentVersionPath"),
        .DocumentStorePath = GetString(currentElement, "documentStorePath"),
        .DocumentStoreAlias = GetString(currentElement, "documentStoreAlias"),
            .IndexingObjectType = CType(GetInteger(currentElement, "indexingObjectType"), IndexingType)
      }
    End Function

    Public Shared Function Create(provider As Provider) As DocumentIndexing
      Return New DocumentIndexing(provider)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentIndexing)
      Return provider.DocumentIndexing.LoadAll()
    End Function

    Public Shared Sub UpdateDictionaryAndLanguage(provider As Provider, optimizeIndexes As Boolean)
      provider.DocumentIndexing.UpdateDictionaryAndLanguage(optimizeIndexes)
    End Sub

  End Class
End Namespace
