' Describes a check-box control of the designer model and moves it to and from an XML element.
' ToXml writes the inherited data and then DefaultValue. The shared FromXml checks the tag name,
' lets BaseFromXml fill the inherited parts, and then reads DefaultValue, falling back to
' unchecked. The stored default is an integer, 0 for unchecked and 1 for checked.
' DefaultValueString converts it to and from the two labels in CheckedArray, which are fetched
' lazily on first use. The class also reports a single-value binding mode for a super grid cell.
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces.Designer

Namespace Model.Designer

Public Class CheckBox : Inherits XamlControl : Implements ISuperGridCellBinding

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The base call supplies the element and BaseToXml runs on it. Only then is DefaultValue added
    ''' as an attribute, so the element that FromXml reads back carries the inherited data plus this
    ''' one value.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim thisElement As XmlElement = MyBase.ToXml(parentElement)
        BaseToXml(thisElement)
        SetAttribute(thisElement, PROPERTYNAME_DEFAULTVALUE, DefaultValue)
        Return thisElement
    End Function

    ''' <summary>
    ''' Shadows the base FromXml so callers get a CheckBox back. The element name must equal the
    ''' class name, which matches the TagName value "CheckBox". Otherwise an ArgumentException is
    ''' thrown before anything is built.
    ''' </summary>
    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As CheckBox
        If Not (currentElement.Name = GetType(CheckBox).Name) Then
            Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(CheckBox).Name}. Was {currentElement.Name}.")
        End If

        Dim control As New CheckBox(provider)
        XamlControl.BaseFromXml(provider, currentElement, control)

        ' A missing DefaultValue attribute leaves the control unchecked, so elements written
        ' without it load as 0.
        If (currentElement.HasAttribute(CheckBox.PROPERTYNAME_DEFAULTVALUE)) Then
            control.DefaultValue = GetInteger(currentElement, CheckBox.PROPERTYNAME_DEFAULTVALUE)
        Else
            control.DefaultValue = CInt(CheckBox.CheckedEnum.UncheckedItem)
        End If

        Return control
    End Function

    Public Overrides Sub Reload()
    End Sub

#Region "[IControl Implementation]"

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.CheckBox
        End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_checkbox")
        End Get
    End Property

    Public Overrides ReadOnly Property TagName As String
        Get
            Return "CheckBox"
        End Get
    End Property

#End Region

#Region "[Interface Implementation: ISuperGridCellBinding]"

    Public ReadOnly Property SuperGridModeSupport As Enums.Designer.SuperGrid.Mode Implements ISuperGridCellBinding.SuperGridModeSupport
        Get
            Return Enums.Designer.SuperGrid.Mode.Binding_SingleValue
        End Get
    End Property

    Public Property SuperGridName As String = "" Implements ISuperGridCellBinding.SuperGridName
    Public Property ColumnName As String = "" Implements ISuperGridCellBinding.ColumnName
    Public Property RowIndex As Integer Implements Interfaces.Designer.ISuperGridCellBinding.RowIndex

#End Region

#Region "[CheckBox Specific Properties]"

    Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
    ''' <summary>
    ''' Holds 0 for unchecked or 1 for checked. These values also serve as indexes into
    ''' CheckedArray, through CheckedEnum.
    ''' </summary>
    Public Property DefaultValue As Integer

    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
    Public Property DefaultValueString As String
        Get
            Return StringFromChecked(Me.DefaultValue)
        End Get
        Set(value As String)
            Me.DefaultValue = CheckedFromString(value)
        End Set
    End Property

    Private Enum CheckedEnum
        UncheckedItem = 0
        CheckedItem = 1
    End Enum

    Private _CheckedArray As String()
    Public ReadOnly Property CheckedArray() As String()
        Get
            ' ReDim _CheckedArray(1) creates a two-slot array with indexes 0 and 1. Each empty
            ' slot is then filled with its label once, so later reads reuse the cached text.
            If _CheckedArray Is Nothing OrElse _CheckedArray.Length < 2 Then ReDim _CheckedArray(1)

            If String.IsNullOrEmpty(_CheckedArray(CheckedEnum.UncheckedItem)) Then
                _CheckedArray(CheckedEnum.UncheckedItem) = GartaNia.Fundamentals.Label.GetLabel("@General_Unchecked")
            End If

            If String.IsNullOrEmpty(_CheckedArray(CheckedEnum.CheckedItem)) Then
                _CheckedArray(CheckedEnum.CheckedItem) = GartaNia.Fundamentals.Label.GetLabel("@General_Checked")
            End If

            Return _CheckedArray
        End Get
    End Property

    ''' <summary>
    ''' Only the exact text of one of the two labels converts: the unchecked label gives 0 and the
    ''' checked label gives 1. Any other string, including Nothing, throws an Exception, so setting
    ''' DefaultValueString to arbitrary text fails.
    ''' </summary>
    Protected Function CheckedFromString(ByVal value As String) As Integer
        If value = CheckedArray(CheckedEnum.UncheckedItem) Then
            Return CheckedEnum.UncheckedItem
        ElseIf value = CheckedArray(CheckedEnum.CheckedItem) Then
            Return CheckedEnum.CheckedItem
        Else
            Throw New Exception("Not possible convert string to checked")
        End If
    End Function

    Protected Function StringFromChecked(ByVal value As Integer) As String
        ' Any value other than 0 or 1 matches no case, and the function then returns Nothing.
        Select Case value
            Case CheckedEnum.UncheckedItem
                Return CheckedArray(CheckedEnum.UncheckedItem)
            Case CheckedEnum.CheckedItem
                Return CheckedArray(CheckedEnum.CheckedItem)
        End Select
    End Function

#End Region

End Class

End Namespace
