' Helpers of the client's performance tests (008): finding a grid row by a cell text and the
' number of most recently used items the start page shows.

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonFunctions

        ''' <summary>The index of the first row of grid whose cell in columnIndex shows value; -1 when none does.</summary>
        Public Shared Function GridFindRowIndex(grid As System.Windows.Forms.DataGridView, columnIndex As Integer, value As String) As Integer
            If grid Is Nothing OrElse columnIndex < 0 OrElse columnIndex >= grid.Columns.Count Then Return -1
            For Each row As System.Windows.Forms.DataGridViewRow In grid.Rows
                Dim cellValue As Object = row.Cells(columnIndex).Value
                If cellValue IsNot Nothing AndAlso String.Equals(cellValue.ToString(), value, StringComparison.Ordinal) Then Return row.Index
            Next
            Return -1
        End Function

        ''' <summary>
        ''' How many most recently used items the start page lists: the client's explorer manager's
        ''' NumberOfMRU (the client sets the manager at its start).
        ''' </summary>
        Public Shared Function GetNumberOfMRU() As Integer
            Return CInt(Global.GartaNia.Client.Common.MyApplication.ExplorerManager.NumberOfMRU)
        End Function
    End Class
End Namespace
