' Models a designer numeric field: its value range, display pattern, default value,
' calculator-button flag, currency settings and grid-cell binding, and how these are saved to and
' loaded from XML. ToXml and FromXml carry the typed settings as attributes on an element named
' after the class. Most settings also have a paired String property that converts to and from
' text: booleans through StringFromBoolean and BooleanFromString, the currency-code position
' through a shared array of labels, and the default currency id through the currency list loaded
' via the provider. DefaultValue and DefaultValueString each update the other's backing field, so
' either can be set first.
Namespace Model.Designer
Public Class [Double]
    Inherits XamlControl
    Implements Interfaces.Designer.ISuperGridCellBinding

    Public Const CURRENCY_NODE_NAME_SUFFIX As String = "_servcustdatecurrencycode"
    Private _MinValue As Double
    Private _MaxValue As Double
    Public Const DOUBLE_FAKE_PATTERN As String = " "
    Public Const PROPERTYNAME_PATTERN As String = "NumericPattern"
    Private _Pattern As String = String.Empty
    ''' <summary>
    ''' PROPERTYNAME_DEFAULTVALUE, PROPERTYNAME_BUTTONCALCULATORVISIBLE and the private lowercase
    ''' constants are also the XML attribute names in ToXml and FromXml, so changing their text
    ''' changes the stored format.
    ''' </summary>
    Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
    ''' <summary>
    ''' _DefaultValue and _DefaultValueString are a mirrored pair that should be written only
    ''' through DefaultValue or DefaultValueString so each is refreshed with the other; Nothing
    ''' means there is no default.
    ''' </summary>
    Private _DefaultValue As Double? = Nothing
    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
    Private _DefaultValueString As String = String.Empty
    Public Const PROPERTYNAME_BUTTONCALCULATORVISIBLE As String = "ButtonCalculatorVisible"
    Private _ButtonCalculatorVisible As Boolean = False
    Public Const PROPERTYNAME_BUTTONCALCULATORVISIBLESTRING As String = "ButtonCalculatorVisibleString"
    Private Const PROPERTYNAME_ISCURRENCY As String = "isCurrency"
    Private _IsCurrency As Boolean = False
    Public Const PROPERTYNAME_ISCURRENCYSTRING As String = "IsCurrencyString"
    Private Const PROPERTYNAME_CANCHANGECURRENCY As String = "canChangeCurrency"
    Private _CanChangeCurrency As Boolean = False
    Public Const PROPERTYNAME_CANCHANGECURRENCYSTRING As String = "CanChangeCurrencyString"
    Private Const PROPERTYNAME_WHERESHOWCURRENCYCODE As String = "whereShowCurrencyCode"
    Private _WhereShowCurrencyCode As TypeShowCurrencyCode = TypeShowCurrencyCode.Prefix
    Public Const PROPERTYNAME_WHERESHOWCURRENCYCODE_STRING As String = "WhereShowCurrencyCodeString"
    Private Const PROPERTYNAME_DEFAULTCURRENCYID As String = "defaultCurrencyId"
    ''' <summary>
    ''' -1 means no default currency: DefaultCurrencyIdFromString returns it when no code matches,
    ''' and StringFromDefaultCurrencyId gives an empty string for any id that is not above zero.
    ''' </summary>
    Private _DefaultCurrencyId As Integer = -1
    Public Const PROPERTYNAME_DOUBLE_DEFAULTCURRENCYIDSTRING As String = "DoubleDefaultCurrencyIdString"

    Private _SuperGridName As String = ""
    Private _ColumnName As String = ""
    Private _RowIndex As Integer

    ''' <summary>
    ''' Writes the base control attributes first, then this control's settings.
    ''' WhereShowCurrencyCode is stored as its enum number (Prefix 0, Suffix 1), so reordering the
    ''' enum would change how saved XML reads back.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element = MyBase.ToXml(parentElement)
        BaseToXml(element)
        SetAttribute(element, "pattern", Pattern)
        SetAttribute(element, "minValue", MinValue)
        SetAttribute(element, "maxValue", MaxValue)
        SetAttribute(element, PROPERTYNAME_DEFAULTVALUE, DefaultValue)
        SetAttribute(element, PROPERTYNAME_BUTTONCALCULATORVISIBLE, ButtonCalculatorVisible)
        SetAttribute(element, PROPERTYNAME_ISCURRENCY, IsCurrency)
        SetAttribute(element, PROPERTYNAME_CANCHANGECURRENCY, CanChangeCurrency)
        SetAttribute(element, PROPERTYNAME_WHERESHOWCURRENCYCODE, CType(WhereShowCurrencyCode, Integer))
        SetAttribute(element, PROPERTYNAME_DEFAULTCURRENCYID, DefaultCurrencyId)

        Return element
    End Function

    ''' <summary>
    ''' The element's tag must be the class name "Double", otherwise an ArgumentException is thrown.
    ''' Pattern and the range are read unconditionally, but each later setting is assigned only when
    ''' its attribute exists, so a missing one keeps its field default (Nothing, False, Prefix or
    ''' -1).
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As [Double]
        If (currentElement.Name <> GetType([Double]).Name) Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType([Double]).Name, currentElement.Name))
        End If

        Dim doubleControl As New [Double](provider)
        BaseFromXml(provider, currentElement, doubleControl)

        doubleControl.Pattern = GetString(currentElement, "pattern")
        doubleControl.MinValue = GetDouble(currentElement, "minValue")
        doubleControl.MaxValue = GetDouble(currentElement, "maxValue")
        If (currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE)) Then
            ' Goes through the DefaultValue setter, so DefaultValueString is refreshed from the
            ' parsed value as well.
            doubleControl.DefaultValue = GetDoubleNullable(currentElement, PROPERTYNAME_DEFAULTVALUE)
        End If
        If (currentElement.HasAttribute(PROPERTYNAME_BUTTONCALCULATORVISIBLE)) Then
            doubleControl.ButtonCalculatorVisible = GetBoolean(currentElement, PROPERTYNAME_BUTTONCALCULATORVISIBLE)
        End If

        If (currentElement.HasAttribute(PROPERTYNAME_ISCURRENCY)) Then
            doubleControl.IsCurrency = GetBoolean(currentElement, PROPERTYNAME_ISCURRENCY)
        End If

        If (currentElement.HasAttribute(PROPERTYNAME_CANCHANGECURRENCY)) Then
            doubleControl.CanChangeCurrency = GetBoolean(currentElement, PROPERTYNAME_CANCHANGECURRENCY)
        End If

        If (currentElement.HasAttribute(PROPERTYNAME_WHERESHOWCURRENCYCODE)) Then
            doubleControl.WhereShowCurrencyCode = CType(GetInteger(currentElement, PROPERTYNAME_WHERESHOWCURRENCYCODE), TypeShowCurrencyCode)
        End If

        If (currentElement.HasAttribute(PROPERTYNAME_DEFAULTCURRENCYID)) Then
            doubleControl.DefaultCurrencyId = GetInteger(currentElement, PROPERTYNAME_DEFAULTCURRENCYID)
        End If

        Return doubleControl
    End Function

    Public Overrides Sub Reload()
        'NOP
    End Sub

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.Double
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_double")
        End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
        Get
            Return GetType([Double]).Name
        End Get
    End Property

    Public Property MinValue As Double
        Get
            Return _MinValue
        End Get
        Set(value As Double)
            _MinValue = value
        End Set
    End Property
    Public Property MaxValue As Double
        Get
            Return _MaxValue
        End Get
        Set(value As Double)
            _MaxValue = value
        End Set
    End Property
    Public Property Pattern As String
        Get
            Return _Pattern
        End Get
        Set(value As String)
            _Pattern = value
        End Set
    End Property
    Public Property DefaultValue As Double?
        Get
            Return _DefaultValue
        End Get
        Set(value As Double?)
            ' Setting the typed value rewrites the text form too; Nothing becomes an empty string.
            _DefaultValue = value
            _DefaultValueString = DoubleNullableToString(value)
        End Set
    End Property
    Public Property DefaultValueString As String
        Get
            Return _DefaultValueString
        End Get
        Set(value As String)
            ' The raw text is kept even when it fails to parse: "abc" is stored here while
            ' DefaultValue becomes Nothing, so only this setter can leave the two forms out of
            ' step.
            _DefaultValueString = value
            _DefaultValue = StringToDoubleNullable(value)
        End Set
    End Property
    Private Function DoubleNullableToString(value As Double?) As String
        ' Convert.ToString formats a non-null value with the current culture and returns an empty
        ' string for Nothing, so this pairs with the culture-aware TryParse below.
        Return System.Convert.ToString(value)
    End Function
    Private Function StringToDoubleNullable(value As String) As Double?
        ' Empty or null text means no default; otherwise TryParse with the current culture
        ' decides, and text it rejects also yields Nothing rather than an exception.
        If (String.IsNullOrEmpty(value)) Then Return Nothing

        Dim result As Double
        If Double.TryParse(value, result) Then
            Return result
        Else
            Return Nothing
        End If
    End Function

    Public Property ButtonCalculatorVisible As Boolean
        Get
            Return _ButtonCalculatorVisible
        End Get
        Set(value As Boolean)
            _ButtonCalculatorVisible = value
        End Set
    End Property
    ''' <summary>
    ''' Text form of ButtonCalculatorVisible for string-bound editors; IsCurrencyString and
    ''' CanChangeCurrencyString below work the same way through StringFromBoolean and
    ''' BooleanFromString.
    ''' </summary>
    Public Property ButtonCalculatorVisibleString As String
        Get
            Return StringFromBoolean(ButtonCalculatorVisible)
        End Get
        Set(value As String)
            ButtonCalculatorVisible = BooleanFromString(value)
        End Set
    End Property

    Public Property IsCurrency As Boolean
        Get
            Return _IsCurrency
        End Get
        Set(value As Boolean)
            _IsCurrency = value
        End Set
    End Property
    Public Property IsCurrencyString As String
        Get
            Return StringFromBoolean(IsCurrency)
        End Get
        Set(value As String)
            IsCurrency = BooleanFromString(value)
        End Set
    End Property

    Public Property CanChangeCurrency As Boolean
        Get
            Return _CanChangeCurrency
        End Get
        Set(value As Boolean)
            _CanChangeCurrency = value
        End Set
    End Property
    Public Property CanChangeCurrencyString As String
        Get
            Return StringFromBoolean(CanChangeCurrency)
        End Get
        Set(value As String)
            CanChangeCurrency = BooleanFromString(value)
        End Set
    End Property

    ''' <summary>
    ''' The values also serve as indexes into TypeShowCurrencyCodeArray and as the integer saved to
    ''' XML, so Prefix must stay 0 and Suffix 1.
    ''' </summary>
    Public Enum TypeShowCurrencyCode
        Prefix
        Suffix
    End Enum
    Public Property WhereShowCurrencyCode As TypeShowCurrencyCode
        Get
            Return _WhereShowCurrencyCode
        End Get
        Set(value As TypeShowCurrencyCode)
            _WhereShowCurrencyCode = value
        End Set
    End Property
    ''' <summary>
    ''' The text form is the localized label for the position; text that matches neither label sets
    ''' Prefix.
    ''' </summary>
    Public Property WhereShowCurrencyCodeString As String
        Get
            Return StringFromTypeShowCurrencyCode(WhereShowCurrencyCode)
        End Get
        Set(value As String)
            WhereShowCurrencyCode = TypeShowCurrencyCodeFromString(value)
        End Set
    End Property

    ''' <summary>
    ''' Loads every currency through the provider on each call and returns the code of the first
    ''' entry whose id matches. An id of zero or below, an empty or missing list, or no match gives
    ''' an empty string; for example, the default -1 returns an empty string without searching.
    ''' </summary>
    Private Function StringFromDefaultCurrencyId(value As Integer) As String
        Dim result As String = String.Empty

        Dim currencies = Model.Currency.Currency.LoadAll(Provider)
        If Not currencies Is Nothing AndAlso currencies.Count > 0 AndAlso value > 0 Then
            For Each item In currencies
                If Not item Is Nothing AndAlso item.CurrencyId = value Then
                    result = item.CurrencyCode
                    Exit For
                End If
            Next
        End If

        Return result
    End Function
    ''' <summary>
    ''' Reverse lookup by code, comparing both sides after ToLower, so "abc" and "ABC" find the same
    ''' entry, and the first match wins if codes repeat. Empty text, no currencies or no match give
    ''' -1.
    ''' </summary>
    Private Function DefaultCurrencyIdFromString(value As String) As Integer
        Dim result As Integer = -1

        Dim currencies = Model.Currency.Currency.LoadAll(Provider)
        If Not currencies Is Nothing AndAlso currencies.Count > 0 AndAlso Not String.IsNullOrEmpty(value) Then
            For Each item In currencies
                If Not item Is Nothing AndAlso item.CurrencyCode.ToLower = value.ToLower Then
                    result = item.CurrencyId
                    Exit For
                End If
            Next
        End If

        Return result
    End Function
    Public Property DefaultCurrencyId As Integer
        Get
            Return _DefaultCurrencyId
        End Get
        Set(ByVal value As Integer)
            _DefaultCurrencyId = value
        End Set
    End Property
    ''' <summary>
    ''' Each read or write of this text form loads the currency list again through the provider.
    ''' </summary>
    Public Property DoubleDefaultCurrencyIdString As String
        Get
            Return StringFromDefaultCurrencyId(DefaultCurrencyId)
        End Get
        Set(value As String)
            DefaultCurrencyId = DefaultCurrencyIdFromString(value)
        End Set
    End Property

    ''' <summary>
    ''' Reports no grid mode support; the grid name, column and row below are plain stored values
    ''' with no logic of their own.
    ''' </summary>
    Public ReadOnly Property SuperGridModeSupport As Enums.Designer.SuperGrid.Mode Implements Interfaces.Designer.ISuperGridCellBinding.SuperGridModeSupport
        Get
            Return Enums.Designer.SuperGrid.Mode.None
        End Get
    End Property
    Public Property SuperGridName As String Implements Interfaces.Designer.ISuperGridCellBinding.SuperGridName
        Get
            Return _SuperGridName
        End Get
        Set(ByVal value As String)
            _SuperGridName = value
        End Set
    End Property
    Public Property ColumnName As String Implements Interfaces.Designer.ISuperGridCellBinding.ColumnName
        Get
            Return _ColumnName
        End Get
        Set(ByVal value As String)
            _ColumnName = value
        End Set
    End Property
    Public Property RowIndex As Integer Implements Interfaces.Designer.ISuperGridCellBinding.RowIndex
        Get
            Return _RowIndex
        End Get
        Set(ByVal value As Integer)
            _RowIndex = value
        End Set
    End Property

    Private Shared _TypeShowCurrencyCodeArray As String()
    ''' <summary>
    ''' Built lazily and shared by all instances. ReDim with upper bound 1 makes two slots, and each
    ''' slot is filled from its label key only while it is empty, so the first non-empty label is
    ''' kept for the rest of the process.
    ''' </summary>
    Public Shared ReadOnly Property TypeShowCurrencyCodeArray As String()
        Get
            If _TypeShowCurrencyCodeArray Is Nothing OrElse _TypeShowCurrencyCodeArray.Length < 2 Then
                ReDim _TypeShowCurrencyCodeArray(1)
            End If

            If String.IsNullOrEmpty(_TypeShowCurrencyCodeArray(0)) Then
                _TypeShowCurrencyCodeArray(0) = GartaNia.Fundamentals.Label.GetLabel("@MF_Prefix")
            End If
            If String.IsNullOrEmpty(_TypeShowCurrencyCodeArray(1)) Then
                _TypeShowCurrencyCodeArray(1) = GartaNia.Fundamentals.Label.GetLabel("@MF_Suffix")
            End If

            Return _TypeShowCurrencyCodeArray
        End Get
    End Property
    Public Shared Function TypeShowCurrencyCodeFromString(ByVal value As String) As TypeShowCurrencyCode
        ' Exact, case-sensitive comparison with the label text; any unmatched value falls back to
        ' Prefix.
        If value = TypeShowCurrencyCodeArray(0) Then Return TypeShowCurrencyCode.Prefix
        If value = TypeShowCurrencyCodeArray(1) Then Return TypeShowCurrencyCode.Suffix
        Return TypeShowCurrencyCode.Prefix
    End Function
    Public Shared Function StringFromTypeShowCurrencyCode(ByVal value As TypeShowCurrencyCode) As String
        Select Case value
            Case TypeShowCurrencyCode.Prefix, TypeShowCurrencyCode.Suffix
                ' The enum value is used directly as the array index, which works only because
                ' Prefix and Suffix are 0 and 1; any other number cast into the enum returns an
                ' empty string.
                Return TypeShowCurrencyCodeArray(value)
            Case Else
                Return String.Empty
        End Select
    End Function

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
