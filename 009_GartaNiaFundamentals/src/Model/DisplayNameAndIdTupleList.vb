
Namespace Model
    ''' <summary>
    ''' List of (id, display name, flag) tuples of one table, used to offer the items of a cached
    ''' table by name. Written from its callers (Customer, Version).
    ''' </summary>
    Public Class DisplayNameAndIdTupleList
        Inherits List(Of PseudoTuples.PseudoTuple(Of Integer, String, Boolean))

        Public Sub New(ByVal tableId As Enums.TableId)
            MyBase.New()
            Me.TableId = tableId
        End Sub

        Public ReadOnly Property TableId As Enums.TableId
    End Class
End Namespace
