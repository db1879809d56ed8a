' Describes a document being archived: its name, whether it was converted, its file name and an
' optional target file name. ToXml writes four attributes and FromXml reads them back, treating
' targetFileName as optional so that elements without it still load. The object has no reload
' behaviour.
Imports System.IO
Imports System.Xml

Namespace Model.Archiving
  Public Class ArchiveDocument
    Inherits GartaNiaObject

#Region " Constructors "

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As ArchiveDocument
      Return New ArchiveDocument(provider)
    End Function

#End Region

#Region " Private vars "

    Private _DocumentName As String
    Private _Converted As Boolean
    Private _FileName As String
    Private _TargetFileName As String

#End Region

#Region " Public properties "

    Public Property DocumentName() As String
      Get
        Return _DocumentName
      End Get
      Set(ByVal value As String)
        _DocumentName = value
      End Set
    End Property
    Public Property Converted() As Boolean
      Get
        Return _Converted
      End Get
      Set(ByVal Value As Boolean)
        _Converted = Value
      End Set
    End Property
    Public Property FileName() As String
      Get
        Return _FileName
      End Get
      Set(ByVal value As String)
        _FileName = value
      End Set
    End Property
    Public Property TargetFileName() As String
      Get
        Return _TargetFileName
      End Get
      Set(value As String)
        _TargetFileName = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the extension including its dot, e.g. "c:\tempfiles\report.pdf" gives ".pdf"; a name
    ''' without an extension gives an empty string, and a Nothing or empty DocumentName returns
    ''' String.Empty before Path is called.
    ''' </summary>
    Public ReadOnly Property DocumentNameExtension() As String
      Get
        ' This is a helper property to get the filename extension (file type) for the converted document.
        ' Example: "c:\tempfiles\currentfilename.pdf"
        If String.IsNullOrEmpty(Me.DocumentName) Then Return String.Empty

        Dim currentString As String = Path.GetExtension(DocumentName)
        Return currentString '".pdf"
      End Get
    End Property

#End Region

#Region " Methods for XML serialization "

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentXmlElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentXmlElement, "documentName", Me.DocumentName)
      ' Converted is written as a Boolean and read back with GetBoolean, so both sides must agree
      ' on its text form.
      SetAttribute(currentXmlElement, "converted", Me.Converted)
      SetAttribute(currentXmlElement, "fileName", Me.FileName)
      SetAttribute(currentXmlElement, "targetFileName", Me.TargetFileName)

      Return currentXmlElement
    End Function

    Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ArchiveDocument
      Dim currentObject As New ArchiveDocument(provider)
      currentObject.DocumentName = GetString(currentElement, "documentName")
      currentObject.Converted = GetBoolean(currentElement, "converted")
      currentObject.FileName = GetString(currentElement, "fileName")
      ' Only this attribute is checked for presence; when it is absent, TargetFileName stays
      ' Nothing, while the other three are read unconditionally.
      If currentElement.Attributes("targetFileName") IsNot Nothing Then currentObject.TargetFileName = GetString(currentElement, "targetFileName")

      Return currentObject
    End Function

    ''' <summary>
    ''' Empty, so calling Reload on this type leaves the current values as they are.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#End Region

  End Class
End Namespace
