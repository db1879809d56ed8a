Namespace Model

    Partial Public Class GartaNiaObjectList(Of T)

        ''' <summary>
        ''' The items as a Collection(Of T) (a new collection over a copy of the list), for the
        ''' callers that cast a list to Collection(Of T) (040's SignDocument dialog). Narrowing, so that
        ''' it takes no part in choosing between overloads.
        ''' </summary>
        Public Shared Narrowing Operator CType(ByVal list As GartaNiaObjectList(Of T)) As System.Collections.ObjectModel.Collection(Of T)
            If list Is Nothing Then Return Nothing
            Return New System.Collections.ObjectModel.Collection(Of T)(New List(Of T)(list))
        End Operator

    End Class

End Namespace
