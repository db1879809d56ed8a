' Converts in both directions between the WinForms SortOrder and the ListSortDirection used for
' component-model sorting, with stateless shared functions that the SortOrderExtensions module
' forwards to.
Imports System.ComponentModel
Imports System.Windows.Forms
Public NotInheritable Class SortOrderConverter

    Public Sub New()
    End Sub

    ''' <summary>Konverterer en System.Windows.Forms.SortOrder-enumeration til en System.ComponentModel.ListSortDirection-enumeration.</summary>
    ''' <param name="value">Denne metode understøtter ikke værdien None (Ingen). Undgå at angive SortOrder.None til parameteren value.</param>
    Public Shared Function ToListSortDirection([value] As SortOrder) As ListSortDirection
        Select Case [value]
            Case SortOrder.Descending
                Return ListSortDirection.Descending
            ' Any value other than Descending, including SortOrder.None, falls through to
            ' Ascending.
            Case Else
                Return ListSortDirection.Ascending
        End Select
    End Function

    Public Shared Function FromListSortDirection([value] As ListSortDirection) As SortOrder
        ' If the value is outside the two enum members, ret is never assigned and keeps its
        ' default of zero, which is SortOrder.None.
        Dim ret As SortOrder

        Select Case [value]
            Case System.ComponentModel.ListSortDirection.Ascending
                ret = SortOrder.Ascending
                Exit Select

            Case System.ComponentModel.ListSortDirection.Descending
                ret = SortOrder.Descending
                Exit Select
        End Select

        Return ret
    End Function

End Class
