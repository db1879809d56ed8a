' Holds rows used for document indexing: DocumentIndex pairs a document and version with the store
' path parts that locate it, DocumentIndexError keeps a count, time and message per version,
' DocumentIndexData carries content as an XmlReader, and DocumentIndexProperties turns extracted
' text into a small XML document. The first three are plain property holders linked by
' DocumentVersionId, each with an element constructor that hands the element to FromXml.
' DocumentIndexProperties builds its output only from its own overridable properties.
Imports System.Text
Imports System.Xml

Namespace Objects

  ''' <summary>
  ''' The DocumentIndex represents a document index table row
  ''' </summary>
  Public Class DocumentIndex
    Inherits GartaNia.Fundamentals.Objects.ObjectBase

    ''' <summary>
    ''' Path parts that FullPath joins; none has an initialiser, so all start as Nothing.
    ''' </summary>
    Private _title As String
    Private _documentId As Integer
    Private _documentVersionId As Integer
    Private _documentVersionPath As String
    Private _documentStorePath As String
    Private _documentStoreAlias As String

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
      MyClass.New()
      FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
      MyBase.FromXml(currentElement)
      Throw New NotImplementedException("FromXml not implemented")

    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      MyBase.ToXml(parentElement)
      Throw New NotImplementedException("ToXml not implemented")
    End Function

    ''' <summary>
    ''' Joins store path, store alias and version path in that order through the project's
    ''' three-argument Path.Combine helper, recomputed on every read rather than stored.
    ''' </summary>
    Public ReadOnly Property FullPath As String
      Get
        Return GartaNia.Fundamentals.Functions.IO.Path.Combine(_documentStorePath, _documentStoreAlias, _documentVersionPath)
      End Get
    End Property

    Public Property Title As String
      Get
        Return _title
      End Get
      Set(ByVal value As String)
        _title = value
      End Set
    End Property

    Public Property DocumentId As Integer
      Get
        Return _documentId
      End Get
      Set(ByVal value As Integer)
        _documentId = value
      End Set
    End Property

    Public Property DocumentVersionId As Integer
      Get
        Return _documentVersionId
      End Get
      Set(ByVal value As Integer)
        _documentVersionId = value
      End Set
    End Property

    Public Property DocumentVersionPath As String
      Get
        Return _documentVersionPath
      End Get
      Set(ByVal value As String)
        _documentVersionPath = value
      End Set
    End Property

    Public Property DocumentStorePath As String
      Get
        Return _documentStorePath
      End Get
      Set(ByVal value As String)
        _documentStorePath = value
      End Set
    End Property

    Public Property DocumentStoreAlias As String
      Get
        Return _documentStoreAlias
      End Get
      Set(ByVal value As String)
        _documentStoreAlias = value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' Binding list of DocumentIndex rows, filled from an element through FromXml after the base
  ''' constructor.
  ''' </summary>
  Public Class DocumentIndexList
    Inherits Objects.BindingListBase(Of GartaNia.Fundamentals.Objects.DocumentIndex)

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
      MyClass.New()
      FromXml(currentElement)
    End Sub
  End Class


  ''' <summary>
  ''' DocumentIndexError (DI_Error) represents the latest error when indexing a document.
  ''' </summary>
  Public Class DocumentIndexError
    Inherits GartaNia.Fundamentals.Objects.ObjectBase

    ''' <summary>
    ''' Per-version state; nothing in this class updates ErrorCount or LastError, so callers set
    ''' both.
    ''' </summary>
    Private _documentVersionId As Integer
    Private _errorCount As Integer
    Private _lastError As DateTime
    Private _errorMessage As String

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
      MyClass.New()
      FromXml(currentElement)
    End Sub

    Public Property DocumentVersionId As Integer
      Get
        Return _documentVersionId
      End Get
      Set(ByVal value As Integer)
        _documentVersionId = value
      End Set
    End Property

    Public Property ErrorCount As Integer
      Get
        Return _errorCount
      End Get
      Set(ByVal value As Integer)
        _errorCount = value
      End Set
    End Property

    Public Property LastError As DateTime
      Get
        Return _lastError
      End Get
      Set(ByVal value As DateTime)
        _lastError = value
      End Set
    End Property

    Public Property ErrorMessage As String
      Get
        Return _errorMessage
      End Get
      Set(ByVal value As String)
        _errorMessage = value
      End Set
    End Property

    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
      MyBase.FromXml(currentElement)
      Throw New NotImplementedException("FromXml not implemented")

    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      MyBase.ToXml(parentElement)
      Throw New NotImplementedException("ToXml not implemented")
    End Function
  End Class

  ''' <summary>
  ''' DocumentIndexData represents the document data to be indexed.
  ''' </summary>
  Public Class DocumentIndexData
    Inherits GartaNia.Fundamentals.Objects.ObjectBase

    Private _documentVersionId As Integer
    ''' <summary>
    ''' The reader is stored by reference and never opened, read or closed here, so whoever assigns
    ''' it keeps charge of its lifetime; being forward-only, an XmlReader can be consumed once.
    ''' </summary>
    Private _documentData As XmlReader

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
      MyClass.New()
      FromXml(currentElement)
    End Sub

    Public Property DocumentVersionId As Integer
      Get
        Return _documentVersionId
      End Get
      Set(ByVal value As Integer)
        _documentVersionId = value
      End Set
    End Property

    Public Property DocumentData As XmlReader
      Get
        Return _documentData
      End Get
      Set(ByVal value As XmlReader)
        _documentData = value
      End Set
    End Property

    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
      MyBase.FromXml(currentElement)
      Throw New NotImplementedException("FromXml not implemented")

    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      MyBase.ToXml(parentElement)
      Throw New NotImplementedException("ToXml not implemented")

    End Function
  End Class

  Public Class DocumentIndexProperties
    Inherits ObjectBase

    ''' <summary>
    ''' Inputs for GetXmlDocument, which writes Text, PropertiesText and Summary but not
    ''' ErrorMessage.
    ''' </summary>
    Private _Text As String
    Private _PropertiesText As String
    Private _ErrorMessage As String
    Private _Summary As String

    ''' <summary>
    ''' Builds a fresh document: the UTF-8 declaration, then a properties root whose text is
    ''' PropertiesText followed by a standard child with optional text and summary elements. For
    ''' PropertiesText "p", Text "t" and no Summary the result is
    ''' &lt;properties&gt;p&lt;standard&gt;&lt;text&gt;t&lt;/text&gt;&lt;/standard&gt;&lt;/properties&gt;.
    ''' Values are read through the overridable properties, so a subclass can supply them.
    ''' </summary>
    Public Overridable Function GetXmlDocument() As XmlDocument
      Dim xmlDocument As New XmlDocument
      xmlDocument.AppendChild(xmlDocument.CreateXmlDeclaration("1.0", "utf-8", ""))

      Dim propertiesElement As XmlElement = xmlDocument.CreateElement("properties")
      ' InnerText must be set before standard is appended, because assigning InnerText replaces
      ' every child node of the element.
      propertiesElement.InnerText = PropertiesText
      Dim standardElement As XmlElement = xmlDocument.CreateElement("standard")
      propertiesElement.AppendChild(standardElement)
      ' An empty or Nothing Text adds no text element, so standard stays empty when Summary is
      ' empty too.
      If Not String.IsNullOrEmpty(Text) Then
        Dim textElement As XmlElement = xmlDocument.CreateElement("text")
        textElement.InnerText = Text
        standardElement.AppendChild(textElement)
      End If
      If Not String.IsNullOrEmpty(Summary) AndAlso Summary.Length > 0 Then
        Dim summaryElement As XmlElement = xmlDocument.CreateElement("summary")
        summaryElement.InnerText = Summary
        standardElement.AppendChild(summaryElement)
      End If
      ' The root is attached last, after the declaration, because an XmlDocument requires the
      ' declaration to come before its single document element.
      xmlDocument.AppendChild(propertiesElement)
      Return xmlDocument
    End Function

    ''' <summary>
    ''' Adds a space and then the value, so repeated calls build space-separated text: a builder
    ''' holding "a" becomes "a b" after Append("b"), while an empty or Nothing value leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub Append(ByVal value As String, ByVal builder As StringBuilder)
      If Not String.IsNullOrEmpty(value) Then
        builder.Append(" ")
        builder.Append(value)
      End If
    End Sub

    ''' <summary>
    ''' Overridable, and GetXmlDocument reads it through this property, so an override changes the
    ''' generated text element.
    ''' </summary>
    Public Overridable Property Text As String
      Get
        Return _Text
      End Get
      Set(value As String)
        _Text = value
      End Set
    End Property

    Public Overridable Property PropertiesText As String
      Get
        Return _PropertiesText
      End Get
      Set(value As String)
        _PropertiesText = value
      End Set
    End Property

    Public Overridable Property ErrorMessage As String
      Get
        Return _ErrorMessage
      End Get
      Set(value As String)
        _ErrorMessage = value
      End Set
    End Property

    Public Overridable Property Summary As String
      Get
        Return _Summary
      End Get
      Set(value As String)
        _Summary = value
      End Set
    End Property
  End Class

End Namespace
