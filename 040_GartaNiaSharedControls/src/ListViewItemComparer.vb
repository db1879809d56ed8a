' Orders ListView items by the text of one subitem column, either as culture-aware strings or as
' Int32 values, for use as a ListView item sorter.
Imports System.Collections
Imports System.Windows.Forms
Class ListViewItemComparer
    Implements IComparer


    Private column As Integer = 0
    Private isAlphaSort As Boolean

    ''' <summary>
    ''' Defaults to the first column with numeric ordering, since isAlphaSort starts as False.
    ''' </summary>
    Friend Sub New()
        column = 0
    End Sub

    Friend Sub New(ByVal column As Integer,
            ByVal isAlphaSort As Boolean)
        Me.isAlphaSort = isAlphaSort
        Me.column = column
    End Sub

    Public Function Compare(ByVal x As Object,
                            ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        If isAlphaSort = True Then
            Return String.Compare(CType(x, ListViewItem).SubItems(column).Text,
                                  CType(y, ListViewItem).SubItems(column).Text)
        Else
            Dim returnVal As Integer = 0
            ' Texts that do not parse as an Int32 (or missing columns) sort before numbers and compare as equal to each other.
            Dim xValue As Integer = 0
            Dim yValue As Integer = 0
            Dim xIsNumber As Boolean = ReadNumber(x, xValue)
            Dim yIsNumber As Boolean = ReadNumber(y, yValue)
            ' Example: "10" against "9" gives 1, so "9" comes first, and "abc" against "5" gives
            ' -1.
            If xIsNumber AndAlso yIsNumber Then
                returnVal = xValue.CompareTo(yValue)
            ElseIf xIsNumber Then
                returnVal = 1
            ElseIf yIsNumber Then
                returnVal = -1
            Else
                returnVal = 0
            End If
            Return returnVal
        End If
    End Function

    Private Function ReadNumber(ByVal item As Object, ByRef value As Integer) As Boolean
        Dim listItem As ListViewItem = CType(item, ListViewItem)
        ' A column index outside the item's subitems reads as not a number instead of throwing.
        If column < 0 OrElse column >= listItem.SubItems.Count Then
            Return False
        End If
        ' Parsing follows the current culture, and a failed parse leaves value at 0.
        Return Integer.TryParse(listItem.SubItems(column).Text, value)
    End Function

End Class
