' Models a named document property with a text value, a merge value type and an id, and derives
' from that value the output used when writing it. The value is stored raw. Value,
' ExcelNumberFormat and OpenXMLPropertyElementName compute a string form and a number format on
' first use and cache them. IsDefined records whether the value was assigned through the property
' setter after construction.
Imports GartaNia.Fundamentals.Enums


Namespace Office2007merge
Public Class DocumentProperty
    Private _PropertyName As String
    Private _PropertyValue As String
    Private _PropertyType As MergeValueType
    Private _PropertyId As Integer
    Private _IsDefined As Boolean

    Public Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
        Set(ByVal value As String)
            _PropertyName = value
        End Set
    End Property
    ''' <summary>
    ''' Removes spaces only, so "Due Date" becomes "DueDate" while other whitespace and characters
    ''' stay. Throws if PropertyName is Nothing.
    ''' </summary>
    Public ReadOnly Property PropertyNameForExcel() As String
        Get
            Return PropertyName.Replace(" ", "")
        End Get

    End Property
    ''' <summary>
    ''' Never returns Nothing, so callers can treat a missing value as the empty string.
    ''' </summary>
    Public Property PropertyValue() As String
        Get
            If (Me._PropertyValue Is Nothing) Then
                Return String.Empty
            Else
                Return Me._PropertyValue
            End If
        End Get
        Set(ByVal value As String)
            Me._PropertyValue = value
            ' Only this setter marks the property as defined. The constructors write the field
            ' directly, so a freshly built instance reports IsDefined as False even when it has a
            ' value.
            Me._IsDefined = True
        End Set
    End Property

    Public Property PropertyType() As MergeValueType
        Get
            Return _PropertyType
        End Get
        Set(ByVal value As MergeValueType)
            _PropertyType = value
        End Set
    End Property
    Public Property PropertyId() As Integer
        Get
            Return _PropertyId
        End Get
        Set(ByVal value As Integer)
            _PropertyId = value
        End Set
    End Property
    Public ReadOnly Property IsDefined() As Boolean
        Get
            Return _IsDefined
        End Get
    End Property
    ''' <summary>A property with a name and a value and no merge value type (None), as the standard
    ''' document properties are made.</summary>
    Public Sub New(ByVal propertyName As String, ByVal propertyValue As String)
        Me.New(propertyName, propertyValue, MergeValueType.None)
    End Sub

    ''' <summary>
    ''' Leaves the id at 0; only the four-argument overload sets it.
    ''' </summary>
    Public Sub New(ByVal propertyName As String, ByVal propertyValue As String, ByVal propertyType As MergeValueType)
        _PropertyName = propertyName
        _PropertyValue = propertyValue
        _PropertyType = propertyType
    End Sub
    Public Sub New(ByVal propertyName As String, ByVal propertyValue As String, ByVal propertyId As Integer, ByVal propertyType As MergeValueType)
        _PropertyName = propertyName
        _PropertyValue = propertyValue
        _PropertyId = propertyId
        _PropertyType = propertyType
    End Sub
#Region "Data Generation"
    Private _Value As Object = Nothing
    Private _NumberFormat As Integer
    ''' <summary>
    ''' PropertyValue never returns Nothing, so the stored value is always its string. The number
    ''' format is 0, the built-in General format, in both branches.
    ''' </summary>
    Private Sub CalculateTypeDependentData()

        If Me.PropertyValue Is Nothing Then
            Me._Value = "".ToString
            Me._NumberFormat = 0
        Else
            Me._Value = Me.PropertyValue.ToString
            Me._NumberFormat = 0
        End If
    End Sub
    ''' <summary>
    ''' Computed once and cached. After the first read, later changes to PropertyValue do not show
    ''' up here.
    ''' </summary>
    Public ReadOnly Property Value() As Object
        Get
            If Me._Value Is Nothing Then
                CalculateTypeDependentData()
            End If
            Return Me._Value
        End Get
    End Property
    Public ReadOnly Property ValueString() As String
        Get
            Return Value.ToString
        End Get
    End Property
    ''' <summary>
    ''' Recomputes only when the stored format is negative. The field starts at 0, and
    ''' CalculateTypeDependentData also stores 0.
    ''' </summary>
    Public ReadOnly Property ExcelNumberFormat() As Integer
        Get
            If Me._NumberFormat < 0 Then
                CalculateTypeDependentData()
            End If
            Return Me._NumberFormat
        End Get
    End Property
#End Region

#Region "XML Support"
    ''' <summary>
    ''' False for a name that is Nothing, empty or whitespace only, such as "  ".
    ''' </summary>
    Public ReadOnly Property IsCorrect() As Boolean
        Get
            Return Not String.IsNullOrEmpty(PropertyName) AndAlso PropertyName.Trim.Length > 0
        End Get
    End Property
    ''' <summary>
    ''' Fills the value cache as a side effect, then returns the Open XML wide-string variant
    ''' element name whatever PropertyType holds.
    ''' </summary>
    Public ReadOnly Property OpenXMLPropertyElementName() As String
        Get
            If Me._Value Is Nothing Then
                CalculateTypeDependentData()
            End If
            Return "vt:lpwstr"
        End Get
    End Property
#End Region
End Class
End Namespace
