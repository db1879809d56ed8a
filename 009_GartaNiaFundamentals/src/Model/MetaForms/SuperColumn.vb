' SuperColumn holds the name, width, field type and linked combo-box field id of one super column
' in a meta form. ToXml writes these as attributes of a "superColumn" element. FromXml reads that
' element back into an instance, and ListFromXml builds a named PropertiesList from a container
' element.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Xml

Namespace Model.MetaForms

  ''' <summary>Used to store a super column in a meta form.</summary><remarks>This class is only used locally in a session so it doesn't need extensive security measures.</remarks>
  Public Class SuperColumn
    Implements Objects.IToXml

    Public Property Name() As String = String.Empty
    Public Property Width() As String = String.Empty
    Public Property Type() As Enums.Designer.BaseFieldType = Enums.Designer.BaseFieldType.Text
    ''' <summary>
    ''' Here -1 means that no combo-box field is linked.
    ''' </summary>
    Public Property ComboBoxFieldId() As Integer = -1

    ''' <summary>
    ''' The constructor assigns the backing fields of the auto-properties directly, so the defaults
    ''' above apply only where these values are not passed.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal width As String, ByVal type As Enums.Designer.BaseFieldType, ByVal comboBoxFieldId As Integer)
      Me._Name = name
      Me._Width = width
      Me._Type = type
      Me._ComboBoxFieldId = comboBoxFieldId
    End Sub

    Public Function ToXml(ByVal parentElement As XmlElement) As XmlElement Implements Objects.IToXml.ToXml
      ' With no parent element, nothing is created and Nothing is returned. The new element is
      ' built from the parent's owner document and appended to the parent.
      If parentElement Is Nothing Then Return Nothing
      Dim superColumnElement As XmlElement = parentElement.OwnerDocument.CreateElement("superColumn")
      parentElement.AppendChild(superColumnElement)
      superColumnElement.Attributes.Append(superColumnElement.OwnerDocument.CreateAttribute("name")).Value = Name
      superColumnElement.Attributes.Append(superColumnElement.OwnerDocument.CreateAttribute("width")).Value = Width
      ' The type is written as its integer value; FromXml reads it back with CInt.
      superColumnElement.Attributes.Append(superColumnElement.OwnerDocument.CreateAttribute("type")).Value = CInt(Type).ToString
      superColumnElement.Attributes.Append(superColumnElement.OwnerDocument.CreateAttribute("comboBoxFieldId")).Value = ComboBoxFieldId.ToString
      Return superColumnElement
    End Function

    Public Function ToUserFriendlyXml(ByVal parentElement As XmlElement, ByVal version As String) As XmlElement Implements Objects.IToXml.ToUserFriendlyXml
      Throw New NotImplementedException("ToUserFriendlyXml")
    End Function

    Public Shared Function FromXml(ByVal currentElement As XmlElement) As SuperColumn
      ' Check parameters
      If currentElement.Name <> "superColumn" Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: 'superColumn'. Was '{0}'.", currentElement.Name))
      End If

      ' The defaults used while parsing differ from the property initialisers: the type starts as
      ' -1, not Text. So an element without a "type" attribute gives Type -1.
      Dim newSuperColumn As New SuperColumn("", "", CType(-1, Enums.Designer.BaseFieldType), -1)
      With newSuperColumn
        If currentElement.HasAttribute("name") Then ._Name = currentElement.Attributes("name").Value
        If currentElement.HasAttribute("width") Then ._Width = currentElement.Attributes("width").Value
        ' CInt on the attribute text throws if the text is not numeric. An element with type="2"
        ' gives the enum member whose value is 2.
        If currentElement.HasAttribute("type") Then ._Type = CType(CInt(currentElement.Attributes("type").Value), Enums.Designer.BaseFieldType)
        If currentElement.HasAttribute("comboBoxFieldId") Then ._ComboBoxFieldId = CInt(currentElement.Attributes("comboBoxFieldId").Value)
      End With
      Return newSuperColumn
    End Function

    Public Shared Function ListFromXml(ByVal currentElement As XmlElement) As PropertiesList(Of SuperColumn)
      ' The list is named after the container element's tag. Every child node is cast to
      ' XmlElement and must be a "superColumn" element, or the cast or FromXml throws.
      Dim superColumns As New PropertiesList(Of SuperColumn)(currentElement.Name)
      For Each childElement As XmlElement In currentElement.ChildNodes
        superColumns.Add(FromXml(childElement))
      Next
      Return superColumns
    End Function

  End Class

End Namespace
