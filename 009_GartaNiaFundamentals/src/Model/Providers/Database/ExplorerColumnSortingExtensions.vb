Imports System.Runtime.CompilerServices

Namespace Model.Providers.Database
    ''' <summary>
    ''' Helpers on the explorer view's sorting columns that the organisation hierarchy loaders read.
    ''' </summary>
    Friend Module ExplorerColumnSortingExtensions

        ''' <summary>
        ''' True when at least one of the view's columns sorts (its Sorting is set), so that the
        ''' column view's own sort is applied to the loaded items.
        ''' </summary>
        <Extension()>
        Friend Function IsSimpleColumnViewSorting(ByVal sortingColumns As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)) As Boolean
            If sortingColumns Is Nothing Then Return False
            Return sortingColumns.Any(Function(c) c.Sorting <> Enums.SortMode.NotUse)
        End Function

    End Module
End Namespace
