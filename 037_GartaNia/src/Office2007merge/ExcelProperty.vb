' Extends a document property with a cell location, made up of column letters, row text and a list
' location, plus an Excel value type and a shared-string index. FillRange writes the inherited
' cached value and number format into an Aspose.Cells cell. XLocationNumeric turns the column
' letters into a column number.
Imports GartaNia.Fundamentals.Enums

Namespace Office2007merge
Public Class ExcelProperty
    Inherits DocumentProperty
    Private _ExcelValueType As MergeValueType
    Private _XLocation As String = String.Empty
    Private _YLocation As String = String.Empty
    Private _ListLocation As String = String.Empty
    ''' <summary>
    ''' Copies only the name, value and type; the source's id and IsDefined state are not carried
    ''' over.
    ''' </summary>
    Public Sub New(ByVal documentProperty As DocumentProperty)
        MyBase.New(documentProperty.PropertyName, documentProperty.PropertyValue, documentProperty.PropertyType)
    End Sub
    Public Sub New(ByVal propertyName As String, ByVal propertyValue As String, ByVal propertyType As MergeValueType)
        MyBase.New(propertyName, propertyValue, propertyType)
    End Sub
    ''' <summary>
    ''' Another name for the inherited PropertyType, whereas ExcelValueType is a separate field.
    ''' </summary>
    Public Property ExcelType() As MergeValueType
        Get
            Return MyBase.PropertyType
        End Get
        Set(ByVal value As MergeValueType)
            MyBase.PropertyType = value
        End Set
    End Property
    Public Property ExcelValueType() As MergeValueType
        Get
            Return _ExcelValueType
        End Get
        Set(ByVal value As MergeValueType)
            _ExcelValueType = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the letters as base 26 with A counting as 1, so "AB" gives 1 * 26 + 2 = 28. An empty
    ''' location gives 0. Assumes upper-case letters.
    ''' </summary>
    Public ReadOnly Property XLocationNumeric() As Integer
        Get
            Dim n As Integer = 0
            For i As Integer = 0 To Me._XLocation.Length - 1
                ' A=1, B=2, C=3, etc.
                n = n * 26 + (Asc(Me._XLocation.Chars(i)) - 64)
            Next
            Return n
        End Get
    End Property
    Public Property XLocation() As String
        Get
            Return _XLocation
        End Get
        Set(ByVal value As String)
            _XLocation = value
        End Set
    End Property
    Public Property YLocation() As String
        Get
            Return _YLocation
        End Get
        Set(ByVal value As String)
            _YLocation = value
        End Set
    End Property
    Public Property ListLocation() As String
        Get
            Return _ListLocation
        End Get
        Set(ByVal value As String)
            _ListLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the cell's existing style and replaces only its number format index; a new style is
    ''' used when the cell has none.
    ''' </summary>
    Public Sub FillRange(ByVal cell As Aspose.Cells.Cell)
        cell.PutValue(Me.Value)
        Dim c As Aspose.Cells.Style = cell.GetStyle()
        If c Is Nothing Then
            c = New Aspose.Cells.Style()
        End If
        c.Number = Me.ExcelNumberFormat
        cell.SetStyle(c)
    End Sub
    ''' <summary>
    ''' Starts at -1, which no zero-based shared-string index can be, until a caller assigns a
    ''' value.
    ''' </summary>
    Private _SharedStringReference As Integer = -1
    Public Property SharedStringReference() As Integer
        Get
            Return _SharedStringReference
        End Get
        Set(ByVal value As Integer)
            _SharedStringReference = value
        End Set
    End Property
End Class
End Namespace
