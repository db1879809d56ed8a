' Models a template folder as a tree node with an integer id and a name, saved as XML attributes
' next to the parent link that TreeElement reads and writes. Both FromXml and ToXml call the base
' first, so the parent attributes come before "id" and "name". TemplateFolderList holds such
' folders and fills itself from an element through its base list's FromXml.
Imports System.Xml

Namespace Objects
  Public Class TemplateFolder
    Inherits TreeElement

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      _Id = Me.GetAttributeValueInteger(currentElement, "id")
      _Name = Me.GetAttributeValue(currentElement, "name")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      ' These attribute names must stay the same as the ones FromXml reads back.
      Me.SetAttributeValue(currentElement, "id", Me._Id)
      Me.SetAttributeValue(currentElement, "name", Me._Name)
      Return currentElement
    End Function

    Private _Id As Integer
    Property Id() As Integer
      Get
        Return _Id
      End Get
      Set(ByVal value As Integer)
        _Id = value
      End Set
    End Property

    Private _Name As String
    Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Public Sub New()
      ' The new command is overloaded
    End Sub

    Public Sub New(ByVal xmlElement As XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub
  End Class

  Public Class TemplateFolderList
    Inherits BindingListBase(Of TemplateFolder)

    Public Sub New()
      ' The new command is overloaded
    End Sub

    ''' <summary>
    ''' Me.New() runs first, then the base list's FromXml loads the element's children.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub
  End Class
End Namespace
