' Carries one named merge value, optionally with nested child values, and round-trips it through
' XML attributes. ToXml writes the scalar fields as attributes and packs the whole SubItems list
' into a single string attribute. FromXml passes that string back to the list's FromXmlString to
' rebuild the children. AgendaItem and Meeting are never written, so they come back unset after a
' round trip.
Imports System.Xml

Namespace Model.Agenda
  Public Class AgendaMergeProperty
    Inherits GartaNiaObject

#Region " Private Members "
    Private _PropertyField As Enums.AgendaMergeField = Enums.AgendaMergeField.None
    Private _PropertyName As String = String.Empty
    Private _PropertyValue As String = String.Empty
    Private _PropertyValueType As Enums.AgendaMergeValueType = Enums.AgendaMergeValueType.Label
    Private _PropertyTemplateType As Enums.AgendaMergeTemplateType
    Private _SubItems As GartaNiaObjectList(Of AgendaMergeProperty)
    Private _AgendaItem As AgendaItemForMerge
    Private _Meeting As AgendaMeeting
#End Region

#Region " Constructors "
    Public Sub New()
      ' Passes Nothing as the provider, so instances hold no provider; none of the members shown
      ' here use one.
      MyBase.New(Nothing)
    End Sub
#End Region

#Region " Public Properties "

    Public Property PropertyField As Enums.AgendaMergeField
      Get
        Return _PropertyField
      End Get
      Set(value As Enums.AgendaMergeField)
        _PropertyField = value
      End Set
    End Property

    Public Property PropertyName As String
      Get
        Return _PropertyName
      End Get
      Set(value As String)
        _PropertyName = value
      End Set
    End Property

    Public Property PropertyValue As String
      Get
        Return _PropertyValue
      End Get
      Set(value As String)
        _PropertyValue = value
      End Set
    End Property

    Public Property PropertyValueType As Enums.AgendaMergeValueType
      Get
        Return _PropertyValueType
      End Get
      Set(value As Enums.AgendaMergeValueType)
        _PropertyValueType = value
      End Set
    End Property

    Public Property PropertyTemplateType As Enums.AgendaMergeTemplateType
      Get
        Return _PropertyTemplateType
      End Get
      Set(value As Enums.AgendaMergeTemplateType)
        _PropertyTemplateType = value
      End Set
    End Property

    Public Property SubItems As GartaNiaObjectList(Of AgendaMergeProperty)
      Get
        ' Created on first read, so the getter never returns Nothing, even after the setter was
        ' given Nothing; ToXml relies on this when it calls ToXmlString without a check.
        If _SubItems Is Nothing Then
          _SubItems = New GartaNiaObjectList(Of AgendaMergeProperty)
        End If
        Return _SubItems
      End Get
      Set(value As GartaNiaObjectList(Of AgendaMergeProperty))
        _SubItems = value
      End Set
    End Property

    Public Property AgendaItem As AgendaItemForMerge
      Get
        Return _AgendaItem
      End Get
      Set(value As AgendaItemForMerge)
        _AgendaItem = value
      End Set
    End Property

    Public Property Meeting As AgendaMeeting
      Get
        Return _Meeting
      End Get
      Set(value As AgendaMeeting)
        _Meeting = value
      End Set
    End Property

#End Region

#Region " Public Methods "

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim elem = MyBase.ToXml(parentElement)
      ' Enums are stored by their integer value, so renumbering AgendaMergeField,
      ' AgendaMergeValueType or AgendaMergeTemplateType changes the meaning of XML that was
      ' already written.
      SetAttribute(elem, "propertyField", CInt(Me.PropertyField))
      SetAttribute(elem, "propertyName", Me.PropertyName)
      SetAttribute(elem, "propertyValue", Me.PropertyValue)
      SetAttribute(elem, "propertyValueType", CInt(Me.PropertyValueType))
      SetAttribute(elem, "propertyTemplateType", CInt(Me.PropertyTemplateType))
      ' The child list becomes one string stored as an attribute value rather than as child
      ' elements, so nesting depth does not change the element layout.
      Dim subItemsString = Me.SubItems.ToXmlString
      SetAttribute(elem, "subItemsString", subItemsString)
      Return elem
    End Function

    Public Shared Shadows Function FromXml(currentElement As XmlElement) As AgendaMergeProperty
      ' The integers read back are converted implicitly into the enum properties; a number with no
      ' matching enum member is kept as is rather than rejected.
      Dim ret = New AgendaMergeProperty With {
          .PropertyField = SerializableObject.GetInteger(currentElement, "propertyField"),
          .PropertyName = SerializableObject.GetString(currentElement, "propertyName"),
          .PropertyValue = SerializableObject.GetString(currentElement, "propertyValue"),
          .PropertyValueType = SerializableObject.GetInteger(currentElement, "propertyValueType"),
          .PropertyTemplateType = SerializableObject.GetInteger(currentElement, "propertyTemplateType")
        }
      Dim subItemsString = SerializableObject.GetString(currentElement, "subItemsString")
      ' Whatever FromXmlString yields replaces the list; if it yields Nothing, the next read of
      ' SubItems creates an empty list.
      ret.SubItems = GartaNiaObjectList(Of AgendaMergeProperty).FromXmlString(subItemsString)
      Return ret
    End Function

    Public Shared Shadows Function FromXml(parentElement As XmlElement, name As String) As AgendaMergeProperty
      ' Only direct children are searched, and the first element whose tag equals name wins, so
      ' later matches are ignored. Returns Nothing when the parent has no children or none
      ' matches.
      If parentElement.HasChildNodes Then
        For Each currentChild As XmlNode In parentElement.ChildNodes
          If currentChild.Name = name Then
            Dim currentChildElement = TryCast(currentChild, XmlElement)
            If currentChildElement IsNot Nothing Then
              Return AgendaMergeProperty.FromXml(currentChildElement)
            End If
          End If
        Next currentChild
      End If
      Return Nothing
    End Function

#End Region

  End Class
End Namespace
