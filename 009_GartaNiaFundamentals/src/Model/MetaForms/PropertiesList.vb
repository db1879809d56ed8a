Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Xml

Namespace Model.MetaForms

  ''' <summary>
  ''' Used to store a column and a super column in a meta form.
  ''' </summary>
  ''' <remarks>
  ''' This class is only used locally in a session so it doesn't need extensive security measures.
  ''' </remarks>
  Public Class Column
    Implements Objects.IToXml


    Public Property Name() As String = String.Empty
    Public Property Width() As String = String.Empty
    Public Property RegExpression() As String = String.Empty

    ''' <summary>
    ''' Writes the backing fields directly. The arguments may be Nothing, which replaces the
    ''' empty-string defaults.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal width As String, ByVal regExpression As String)
      Me._Name = name
      Me._Width = width
      Me._RegExpression = regExpression
    End Sub

    Public Function ToXml(ByVal parentElement As XmlElement) As XmlElement Implements Objects.IToXml.ToXml
      ' With no parent, nothing is created and Nothing is returned.
      If parentElement Is Nothing Then Return Nothing
      ' The element is created in the parent's own document, so the parent must belong to a
      ' document.
      Dim columnElement As XmlElement = parentElement.OwnerDocument.CreateElement("column")
      parentElement.AppendChild(columnElement)
      columnElement.Attributes.Append(columnElement.OwnerDocument.CreateAttribute("name")).Value = Name
      columnElement.Attributes.Append(columnElement.OwnerDocument.CreateAttribute("width")).Value = Width
      columnElement.Attributes.Append(columnElement.OwnerDocument.CreateAttribute("regexp")).Value = RegExpression
      Return columnElement
    End Function

    ''' <summary>
    ''' This member is not supported and always throws.
    ''' </summary>
    Public Function ToUserFriendlyXml(ByVal parentElement As XmlElement, ByVal version As String) As XmlElement Implements Objects.IToXml.ToUserFriendlyXml
      Throw New NotImplementedException("ToUserFriendlyXml")
    End Function

    Public Shared Function FromXml(ByVal currentElement As XmlElement) As Column
      ' Check parameters
      If currentElement.Name <> "column" Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: 'column'. Was '{0}'.", currentElement.Name))
      End If

      ' Starts from empty strings, so any missing attribute leaves that value as "".
      Dim newColumn As New Column("", "", "")
      With newColumn
        If currentElement.HasAttribute("name") Then ._Name = currentElement.Attributes("name").Value
        If currentElement.HasAttribute("width") Then ._Width = currentElement.Attributes("width").Value
        If currentElement.HasAttribute("regexp") Then ._RegExpression = currentElement.Attributes("regexp").Value
      End With
      Return newColumn
    End Function

    ''' <summary>
    ''' The list is named after the container's tag. Every child node must be a "column" element. A
    ''' non-element child fails the cast in For Each, and any other tag makes FromXml throw.
    ''' </summary>
    Public Shared Function ListFromXml(ByVal currentElement As XmlElement) As PropertiesList(Of Column)
      Dim columns As New PropertiesList(Of Column)(currentElement.Name)
      For Each childElement As XmlElement In currentElement.ChildNodes
        columns.Add(FromXml(childElement))
      Next
      Return columns
    End Function

  End Class

  ''' <summary>
  ''' Used to store fields in a meta form.
  ''' </summary>
  ''' <remarks>This class is used to store form fields in a collection. It does not contain a collection - it is only used to prevent the BindingList from being serialized as an Array when converting from XML to an object.</remarks>
  Public Class PropertiesList(Of T As Objects.IToXml)
    Inherits BindingList(Of T)

    Private _Name As String = String.Empty
    Public Property Name() As String
      Get
        ' An empty name is replaced once by a new GUID string and kept. Repeated reads then return
        ' the same name.
        If String.IsNullOrEmpty(_Name) Then
          _Name = Guid.NewGuid.ToString
        End If
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property
    Public Sub New(ByVal name As String)
      Me._Name = name
    End Sub

    ''' <summary>
    ''' The element is built in a new, separate XmlDocument and is not attached to it. Callers must
    ''' import it before adding it to another document.
    ''' </summary>
    Public Function ToXml() As XmlElement
      ' Create document state so that we can call the function to create sub-elements.
      Dim documentState As New Xml.XmlDocument
      Dim theListElement As XmlElement = documentState.CreateElement(Name)
      For Each item As T In Me
        item.ToXml(theListElement)
      Next
      Return theListElement
    End Function

  End Class

End Namespace
