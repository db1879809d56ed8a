' Holds one defined name as a sheet name plus start and end cell coordinates, all kept as text,
' with column letters and row numbers stored separately. GetRightCell and GetDownCell work out the
' neighbouring start cell and return it as a new unnamed instance. The original is left unchanged,
' and the end coordinates are carried over as they are.
Namespace Office2007merge
Public Class DefinedNameVal
    Private _Key As String
    Private _SheetName As String
    Private _StartColumn As String
    Private _StartRow As String
    Private _EndColumn As String
    Private _EndRow As String

    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property
    Public Property SheetName() As String
        Get
            Return _SheetName
        End Get
        Set(ByVal value As String)
            _SheetName = value
        End Set
    End Property
    Public Property StartColumn() As String
        Get
            Return _StartColumn
        End Get
        Set(ByVal value As String)
            _StartColumn = value
        End Set
    End Property
    Public Property StartRow() As String
        Get
            Return _StartRow
        End Get
        Set(ByVal value As String)
            _StartRow = value
        End Set
    End Property
    Public Property EndColumn() As String
        Get
            Return _EndColumn
        End Get
        Set(ByVal value As String)
            _EndColumn = value
        End Set
    End Property
    Public Property EndRow() As String
        Get
            Return _EndRow
        End Get
        Set(ByVal value As String)
            _EndRow = value
        End Set
    End Property
    ''' <summary>
    ''' Reached only through Me.New from the public constructor, so outside code must supply all six
    ''' values.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Sub New(ByVal key As String, ByVal sheetName As String, ByVal startColumn As String, ByVal startRow As String, ByVal endColumn As String, ByVal endRow As String)
        Me.New()
        Me.Key = key
        Me.SheetName = sheetName
        Me.StartColumn = startColumn
        Me.StartRow = startRow
        Me.EndColumn = endColumn
        Me.EndRow = endRow
    End Sub

    ''' <summary>
    ''' Adds one to the start column, treating it as a letters-only base-26 number and scanning from
    ''' the last letter with a carry. For example, "C" becomes "D" and "AZ" becomes "BA". "ZZ"
    ''' becomes "AAA" because the carry survives the first letter and an "A" is prefixed. An empty
    ''' start column yields an empty one.
    ''' </summary>
    Public Function GetRightCell() As DefinedNameVal
        Dim resultCol As String = String.Empty
        Dim indicator As Boolean = True
        For i As Integer = Me.StartColumn.Length - 1 To 0 Step -1
            Dim x As Char = Me.StartColumn(i)
            If indicator = True Then
                If Me.StartColumn(i) = "Z"c Then
                    indicator = True
                    x = "A"c
                Else
                    x = GetNextChar(Me.StartColumn(i))
                    indicator = False
                End If
            End If
            resultCol = CStr(x) & resultCol
            If i = 0 Then
                If indicator = True Then
                    resultCol = "A" & resultCol
                End If
            End If
        Next i

        ' The key is blanked and only the start column moves; the start row and end coordinates
        ' are copied.
        Return New DefinedNameVal("", Me.SheetName, resultCol, Me.StartRow, Me.EndColumn, Me.EndRow)
    End Function
    Public Function GetDownCell() As DefinedNameVal
        ' For example, a StartRow of "7" becomes "8". CInt throws if StartRow is not numeric text.
        Return New DefinedNameVal("", Me.SheetName, Me.StartColumn, (CInt(StartRow) + 1).ToString, Me.EndColumn, Me.EndRow)
    End Function
    ''' <summary>
    ''' Works on the character code, so it assumes an upper-case letter. Any character whose next
    ''' code lies past "Z" returns "A".
    ''' </summary>
    Private Function GetNextChar(ByVal input As Char) As Char
        Dim value As System.Int16 = System.Convert.ToInt16(input)
        value += CType(1, System.Int16)
        If value > System.Convert.ToInt16("Z"c) Then
            Return "A"c
        Else
            Return System.Convert.ToChar(value)
        End If

    End Function
End Class
End Namespace
