Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' These wrappers call SortOrderConverter, so both call paths share one mapping.
''' </summary>
Public Module SortOrderExtensions

    ''' <summary>Konverterer en System.Windows.Forms.SortOrder-enumeration til en System.ComponentModel.ListSortDirection-enumeration.</summary>
    ''' <param name="[value]">Denne metode understøtter ikke værdien None (Ingen). Undgå at angive SortOrder.None til parameteren value.</param>
    Public Function ToListSortDirection([value] As SortOrder) As ListSortDirection
        ' None comes back as Ascending, so converting back gives Ascending, not None.
        Return SortOrderConverter.ToListSortDirection([value])
    End Function

    ''' <summary>Konverterer en System.ComponentModel.ListSortDirection-enumeration til en System.Windows.Forms.SortOrder-enumeration.</summary>
    Public Function ToWinFormsSortOrder([value] As ListSortDirection) As SortOrder
        Return SortOrderConverter.FromListSortDirection([value])
    End Function
End Module
