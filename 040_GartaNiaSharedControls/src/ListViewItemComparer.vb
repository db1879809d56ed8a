Imports System.Collections
Imports System.Windows.Forms
''' <summary>
''' Compares two ListViewItems by the text of one subitem column, either as text or as whole
''' numbers.
''' </summary>
Class ListViewItemComparer
    Implements IComparer


    Private column As Integer = 0
    Private isAlphaSort As Boolean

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
            ' String.Compare here is case-sensitive and uses the current culture.
            Return String.Compare(CType(x, ListViewItem).SubItems(column).Text,
                                  CType(y, ListViewItem).SubItems(column).Text)
        Else
            Dim returnVal As Integer = 0
            ' If either text does not parse as an Int32, the pair compares as equal.
            Try
                returnVal = _
                    Convert.ToInt32(CType(x, ListViewItem).SubItems(column).Text).CompareTo(Convert.ToInt32(CType(y, ListViewItem).SubItems(column).Text))
            Catch
                returnVal = 0
            End Try
            Return returnVal
        End If
    End Function

End Class
