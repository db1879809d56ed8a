' Describes a whole-number designer field and saves its pattern, range, default value and
' calculator-button flag as attributes of an XML element named Integer, which FromXml reads back.
' DefaultValue and DefaultValueString are two views of one nullable number. Each setter writes the
' other's backing field directly, so neither triggers the other's setter.
' ButtonCalculatorVisibleString is likewise a text view over the Boolean. The
' ISuperGridCellBinding members describe where the field sits in a grid and are not written to the
' XML.
Imports GartaNia.Fundamentals.Interfaces.Designer

Namespace Model.Designer

    ''' <summary>
    ''' An entity class.
    ''' </summary>
    Public Class [Integer]
        Inherits XamlControl

        Implements ISuperGridCellBinding

#Region " Constructors "

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Xml "

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            BaseToXml(element)

            SetAttribute(element, "pattern", Me.Pattern)
            SetAttribute(element, "minValue", Me.MinValue)
            SetAttribute(element, "maxValue", Me.MaxValue)
            SetAttribute(element, PROPERTYNAME_DEFAULTVALUE, Me.DefaultValue)
            SetAttribute(element, PROPERTYNAME_BUTTONCALCULATORVISIBLE, Me.ButtonCalculatorVisible)

            Return element
        End Function

        ''' <summary>
        ''' The element name must equal the class name, or an ArgumentException is thrown. pattern,
        ''' minValue and maxValue are read without a HasAttribute check, while DefaultValue and the
        ''' calculator flag stay at Nothing and False when their attributes are missing.
        ''' </summary>
        Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As [Integer]
            If currentElement.Name = GetType([Integer]).Name Then
                Dim Control As New [Integer](provider)
                XamlControl.BaseFromXml(provider, currentElement, Control)

                Control.Pattern = GetString(currentElement, "pattern")
                Control.MinValue = GetInteger(currentElement, "minValue")
                Control.MaxValue = GetInteger(currentElement, "maxValue")
                If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then
                    Control.DefaultValue = GetIntegerNullable(currentElement, PROPERTYNAME_DEFAULTVALUE)
                End If
                If currentElement.HasAttribute(PROPERTYNAME_BUTTONCALCULATORVISIBLE) Then
                    Control.ButtonCalculatorVisible = GetBoolean(currentElement, PROPERTYNAME_BUTTONCALCULATORVISIBLE)
                End If
                Return Control
            Else
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType([Integer]).Name}. Was {currentElement.Name}.")
            End If
        End Function

#End Region

        ''' <summary>
        ''' An instance of the BaseFieldType parseable to string holding the value of this object (field type).
        ''' </summary>
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.Integer
            End Get
        End Property

        Public Overrides Sub Reload()
        End Sub

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Fundamentals.Label.GetLabel("@designer_integer")
            End Get
        End Property

        Public Overrides ReadOnly Property TagName As String
            Get
                Return NameOf([Integer])
            End Get
        End Property

        ''' <summary>
        ''' Both start at 0 and are not checked against each other or against DefaultValue here.
        ''' </summary>
        Public Property MinValue As Integer
        Public Property MaxValue As Integer
        Public Property Pattern As String = String.Empty
        Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
        Private _DefaultValue As Integer? = Nothing
        ''' <summary>
        ''' The setter keeps DefaultValueString in step: 42 gives "42", and Nothing gives an empty
        ''' string through System.Convert.ToString.
        ''' </summary>
        Public Property DefaultValue As Integer?
            Get
                Return _DefaultValue
            End Get
            Set(value As Integer?)
                _DefaultValue = value
                _DefaultValueString = IntegerNullableToString(value)
            End Set
        End Property
        Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
        Private _DefaultValueString As String = String.Empty

        ''' <summary>
        ''' The text is kept exactly as given. "17" sets DefaultValue to 17, while "abc" stays in
        ''' DefaultValueString with DefaultValue set to Nothing.
        ''' </summary>
        Public Property DefaultValueString As String
            Get
                Return _DefaultValueString
            End Get
            Set(value As String)
                _DefaultValueString = value
                _DefaultValue = StringToIntegerNullable(value)
            End Set
        End Property
        Private Function IntegerNullableToString(ByVal value As Integer?) As String
            Return System.Convert.ToString(value)
        End Function

        ''' <summary>
        ''' Empty text and text Int32.TryParse rejects both give Nothing. Rejected text includes
        ''' "abc" and "2147483648", which is out of Integer range, and parsing follows the current
        ''' culture.
        ''' </summary>
        Private Function StringToIntegerNullable(ByVal value As String) As Integer?
            If String.IsNullOrEmpty(value) Then
                Return Nothing
            Else
                Dim result As Integer
                If Int32.TryParse(value, result) Then
                    Return result
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Const PROPERTYNAME_BUTTONCALCULATORVISIBLE As String = "ButtonCalculatorVisible"
        Private _ButtonCalculatorVisible As Boolean = False
        Public Property ButtonCalculatorVisible As Boolean
            Get
                Return _ButtonCalculatorVisible
            End Get
            Set(value As Boolean)
                _ButtonCalculatorVisible = value
            End Set
        End Property

        Public Const PROPERTYNAME_BUTTONCALCULATORVISIBLESTRING As String = "ButtonCalculatorVisibleString"
        ''' <summary>
        ''' Holds no state of its own; it reads and writes ButtonCalculatorVisible through the
        ''' inherited converters.
        ''' </summary>
        Public Property ButtonCalculatorVisibleString As String
            Get
                Return StringFromBoolean(Me.ButtonCalculatorVisible)
            End Get
            Set(value As String)
                Me.ButtonCalculatorVisible = BooleanFromString(value)
            End Set
        End Property

#Region " ISuperGridCellBinding Implementation "

        ''' <summary>
        ''' Fixed value: the field always reports the DefaultSelection_present grid mode.
        ''' </summary>
        Public ReadOnly Property SuperGridModeSupport As Enums.Designer.SuperGrid.Mode Implements ISuperGridCellBinding.SuperGridModeSupport
            Get
                Return Enums.Designer.SuperGrid.Mode.DefaultSelection_present
            End Get
        End Property

        ''' <summary>
        ''' SuperGridName, ColumnName and RowIndex are plain stored values, set from outside and not
        ''' saved by ToXml.
        ''' </summary>
        Public Property SuperGridName As String = "" Implements ISuperGridCellBinding.SuperGridName

        Public Property ColumnName As String = "" Implements ISuperGridCellBinding.ColumnName

        Public Property RowIndex As Integer Implements ISuperGridCellBinding.RowIndex

#End Region

    End Class


End Namespace
