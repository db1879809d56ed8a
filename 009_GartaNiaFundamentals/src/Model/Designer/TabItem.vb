' Models a tab item of the designer and round-trips it through an XmlElement. ToXml first lets
' MyBase.ToXml and BaseToXml write the shared control attributes, then adds the content type, a
' custom-color flag and four colors. FromXml checks the tag name, restores the shared state
' through XamlControl.BaseFromXml, then reads the same attributes back by the same names. Only
' contentType is read unconditionally; the flag and colors keep their defaults when absent.
' ToString shows the label resolved through the provider.
Imports System.Drawing
Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Excel
Imports GartaNia.Fundamentals.Model.Documents.Template
Imports GartaNia.Fundamentals.Model.Integration
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.System
Imports GartaNia.Fundamentals.Utilities.File
Imports Newtonsoft.Json

Namespace Model.Designer
	Public Class TabItem
		Inherits XamlControl

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
		''' <summary>
		''' The attribute names written here must match the ones FromXml reads: the literal
		''' "contentType" and the PROPERTYNAME constants below.
		''' </summary>
		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
			Dim newElement = MyBase.ToXml(parentElement)
			BaseToXml(newElement)
			' The enum is stored as its integer value and cast back with CType in FromXml, so
			' renumbering ContentType members changes what stored XML means.
			SetAttribute(newElement, "contentType", CInt(ContentType))
			SetAttribute(newElement, PROPERTYNAME_USECUSTOMTABPANELCOLOR, UseCustomTabPanelColor)
			' Colors are stored as signed 32-bit ARGB values. For example, opaque red gives
			' ToArgb() = -65536, and Color.FromArgb(-65536) restores it. A default Color writes 0,
			' which reads back as Color.FromArgb(0), a fully transparent black.
			SetAttribute(newElement, PROPERTYNAME_TABITEMPANELBACKGROUND, TabItemPanelBackground.ToArgb())
			SetAttribute(newElement, PROPERTYNAME_TABITEMPANELBACKGROUND2, TabItemPanelBackground2.ToArgb())
			SetAttribute(newElement, PROPERTYNAME_TABITEM_BACKCOLOR, TabItem_BackColor.ToArgb())
			SetAttribute(newElement, PROPERTYNAME_TABITEM_BACKCOLOR2, TabItem_BackColor2.ToArgb())
			Return newElement
		End Function
		''' <summary>
		''' Throws ArgumentException unless the element is named "TabItem", which is the class name
		''' and also the value of TagName.
		''' </summary>
		Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As TabItem
			If (Not currentElement.Name = GetType(TabItem).Name) Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(TabItem).Name, currentElement.Name))
			Dim newObject As New TabItem(provider)
			XamlControl.BaseFromXml(provider, currentElement, newObject)
			' Unlike the color attributes below, contentType is read without a HasAttribute check.
			newObject.ContentType = CType(SerializableObject.GetInteger(currentElement, "contentType"), GartaNia.Fundamentals.Enums.Designer.ContentType)
			' A missing flag sets False explicitly, the same value as the field default.
			If Not currentElement.HasAttribute(PROPERTYNAME_USECUSTOMTABPANELCOLOR) Then
				newObject.UseCustomTabPanelColor = False
			Else
				newObject.UseCustomTabPanelColor = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_USECUSTOMTABPANELCOLOR)
			End If
			' Each color is assigned only when its attribute exists, so XML without it leaves the
			' color at its default.
			If currentElement.HasAttribute(PROPERTYNAME_TABITEMPANELBACKGROUND) Then
				newObject.TabItemPanelBackground = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMPANELBACKGROUND))
			End If
			If currentElement.HasAttribute(PROPERTYNAME_TABITEMPANELBACKGROUND2) Then
				newObject.TabItemPanelBackground2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEMPANELBACKGROUND2))
			End If
			If currentElement.HasAttribute(PROPERTYNAME_TABITEM_BACKCOLOR) Then
				newObject.TabItem_BackColor = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEM_BACKCOLOR))
			End If
			If currentElement.HasAttribute(PROPERTYNAME_TABITEM_BACKCOLOR2) Then
				newObject.TabItem_BackColor2 = Color.FromArgb(SerializableObject.GetInteger(currentElement, PROPERTYNAME_TABITEM_BACKCOLOR2))
			End If
			Return newObject
		End Function
		Public Overrides Sub Reload()

		End Sub
		Public Overrides ReadOnly Property FieldType As BaseFieldType
			Get
				Return BaseFieldType.TabItem
			End Get
		End Property
		Public Overrides ReadOnly Property FieldTypeLabel() As String
			Get
				Return "no matter"
			End Get
		End Property
		Public Overrides ReadOnly Property TagName As String

			Get
				Return "TabItem"

			End Get
		End Property

		Public Property ContentType As ContentType
		''' <summary>
		''' Lists and bindings that display the object show the translated label rather than the
		''' type name.
		''' </summary>
		Public Overrides Function ToString() As String
			Return TranslatedLabel
		End Function
		Public ReadOnly Property TranslatedLabel As String
			Get
				' The label is resolved through this control's Provider.
				Return GartaNia.Fundamentals.Label.GetLabel(Me.Label, Provider)
			End Get
		End Property
		Public Const PROPERTYNAME_USECUSTOMTABPANELCOLOR As String = "UseCustomTabPanelColor"
		Private _UseCustomTabPanelColor As Boolean = False
		Public Property UseCustomTabPanelColor() As Boolean
			Get
				Return _UseCustomTabPanelColor
			End Get
			Set(ByVal value As Boolean)
				_UseCustomTabPanelColor = value
			End Set
		End Property
		Public Const PROPERTYNAME_TABITEMPANELBACKGROUND As String = "TabItemPanelBackground"
		Private _TabItemPanelBackground As Color
		Public Property TabItemPanelBackground() As Color
			Get
				Return _TabItemPanelBackground
			End Get
			Set(ByVal value As Color)
				_TabItemPanelBackground = value
			End Set
		End Property
		Public Const PROPERTYNAME_TABITEMPANELBACKGROUND2 As String = "TabItemPanelBackground2"
		Private _TabItemPanelBackground2 As Color
		Public Property TabItemPanelBackground2() As Color
			Get
				Return _TabItemPanelBackground2
			End Get
			Set(ByVal value As Color)
				_TabItemPanelBackground2 = value
			End Set
		End Property
		Public Const PROPERTYNAME_TABITEM_BACKCOLOR As String = "TabItem_BackColor"
		Private _TabItem_BackColor As Color
		Public Property TabItem_BackColor() As Color
			Get
				Return _TabItem_BackColor
			End Get
			Set(ByVal value As Color)
				_TabItem_BackColor = value
			End Set
		End Property
		Public Const PROPERTYNAME_TABITEM_BACKCOLOR2 As String = "TabItem_BackColor2"
		Private _TabItem_BackColor2 As Color
		Public Property TabItem_BackColor2() As Color
			Get
				Return _TabItem_BackColor2
			End Get
			Set(ByVal value As Color)
				_TabItem_BackColor2 = value
			End Set
		End Property
		''' <summary>
		''' Visited is neither written by ToXml nor read by FromXml, so it exists only in memory and
		''' resets to False after a round trip.
		''' </summary>
		Private _Visited As Boolean
		Public Property Visited() As Boolean
			Get
				Return _Visited
			End Get
			Set(ByVal value As Boolean)
				_Visited = value
			End Set
		End Property
	End Class
End Namespace
