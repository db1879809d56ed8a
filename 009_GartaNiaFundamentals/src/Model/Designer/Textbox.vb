' Models a designer text box that round-trips through XML and can be bound to a single super-grid
' cell. ToXml writes the shared control attributes, then the expression, its sample, a default
' value and a phone-dialing flag; FromXml validates the tag name, restores the shared state and
' reads those values back. The default value and the dialing flag are optional on reading and keep
' their defaults (empty text, True) when absent. The dialing flag is also exposed as text through
' the XamlControl boolean conversion helpers.
Imports Newtonsoft.Json
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Utilities.File

Namespace Model.Designer
	Public Class Textbox
		Inherits XamlControl
		Implements ISuperGridCellBinding

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
		Public Overrides Sub Reload()

		End Sub
		''' <summary>
		''' The order is base element, then shared attributes via BaseToXml, then the text-box
		''' attributes that FromXml reads by the same names.
		''' </summary>
		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
			Dim newElement = MyBase.ToXml(parentElement)
			BaseToXml(newElement)
			SetAttribute(newElement, "expression", Expression)
			SetAttribute(newElement, "expressionSample", ExpressionSample)
			SetAttribute(newElement, PROPERTYNAME_DEFAULTVALUE, DefaultValue)
			' The attribute name is the constant "AllowPhoneNumberDialingString", although the
			' Boolean property is what is passed.
			SetAttribute(newElement, PROPERTYNAME_ALLOWPHONENUMBERDIALING, AllowPhoneNumberDialing)
			Return newElement
		End Function
		Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Textbox
			' The check compares against the class name "Textbox", not against TagName, which
			' returns "Text".
			If (Not currentElement.Name = GetType(Textbox).Name) Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Textbox).Name, currentElement.Name))
			Dim newObject As New Textbox(provider)
			XamlControl.BaseFromXml(provider, currentElement, newObject)
			' The expression and its sample are read without a HasAttribute check; the two
			' attributes below are optional.
			newObject.Expression = SerializableObject.GetString(currentElement, "expression")
			newObject.ExpressionSample = SerializableObject.GetString(currentElement, "expressionSample")
			If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then
				newObject.DefaultValue = SerializableObject.GetString(currentElement, PROPERTYNAME_DEFAULTVALUE)
			End If
			If currentElement.HasAttribute(PROPERTYNAME_ALLOWPHONENUMBERDIALING) Then
				newObject.AllowPhoneNumberDialing = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_ALLOWPHONENUMBERDIALING)
			End If
			Return newObject
		End Function
		Public Overrides ReadOnly Property FieldType As BaseFieldType
			Get
				Return BaseFieldType.Textbox
			End Get
		End Property
		Public Overrides ReadOnly Property FieldTypeLabel As String
			Get
				Return GartaNia.Fundamentals.Label.GetLabel("@designer_textbox")
			End Get
		End Property
		Public Overrides ReadOnly Property TagName As String

			Get
				Return "Text"

			End Get
		End Property
		''' <summary>
		''' The getter maps a stored Nothing to String.Empty, so readers such as ToXml get empty
		''' text; the setter stores Nothing unchanged.
		''' </summary>
		Public Property Expression() As String
			Get
				Dim value As String
				If (_Expression Is Nothing) Then
					value = String.Empty
				Else
					value = _Expression
				End If
				Return value
			End Get
			Set(ByVal value As String)
				_Expression = value
			End Set
		End Property
		Private _Expression As String
		Public Property ExpressionSample() As String
			Get
				Dim value As String
				If (_ExpressionSample Is Nothing) Then
					value = String.Empty
				Else
					value = _ExpressionSample
				End If
				Return value
			End Get
			Set(ByVal value As String)
				_ExpressionSample = value
			End Set
		End Property
		Private _ExpressionSample As String
		Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
		Private _DefaultValue As String = String.Empty
		''' <summary>
		''' Unlike Expression, there is no Nothing-to-empty mapping here: the field starts as
		''' String.Empty, but assigning Nothing is returned as Nothing.
		''' </summary>
		Public Property DefaultValue As String
			Get
				Return _DefaultValue
			End Get
			Set(value As String)
				_DefaultValue = value
			End Set
		End Property
		Public Const PROPERTYNAME_ALLOWPHONENUMBERDIALING As String = "AllowPhoneNumberDialingString"
		Private _AllowPhoneNumberDialing As Boolean = True
		''' <summary>
		''' This is a text view of AllowPhoneNumberDialing. Both directions go through the
		''' XamlControl StringFromBoolean and BooleanFromString helpers, so no separate state is
		''' kept.
		''' </summary>
		Public Property AllowPhoneNumberDialingString As String
			Get
				Return StringFromBoolean(Me.AllowPhoneNumberDialing)
			End Get
			Set(value As String)
				Me.AllowPhoneNumberDialing = BooleanFromString(value)
			End Set
		End Property
		Public Property AllowPhoneNumberDialing As Boolean
			Get
				Return _AllowPhoneNumberDialing
			End Get
			Set(value As Boolean)
				_AllowPhoneNumberDialing = value
			End Set
		End Property
		''' <summary>
		''' A text box always reports Cell mode.
		''' </summary>
		Public ReadOnly Property SuperGridModeSupport As GartaNia.Fundamentals.Enums.Designer.SuperGrid.Mode Implements ISuperGridCellBinding.SuperGridModeSupport
			Get
				Return GartaNia.Fundamentals.Enums.Designer.SuperGrid.Mode.Cell
			End Get
		End Property
		''' <summary>
		''' These three binding values are not written by ToXml or read by FromXml, so after a round
		''' trip they return to "", "" and 0.
		''' </summary>
		Public Property SuperGridName As String = "" Implements ISuperGridCellBinding.SuperGridName
		Public Property ColumnName As String = "" Implements ISuperGridCellBinding.ColumnName
		Public Property RowIndex As Integer = 0 Implements ISuperGridCellBinding.RowIndex
	End Class
End Namespace
