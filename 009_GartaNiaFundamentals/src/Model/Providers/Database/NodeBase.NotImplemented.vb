Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class NodeBase

        Public Overrides Function CheckMixedObjectsMoveAllowed(moveNodeList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), targetNode As GartaNia.Fundamentals.Model.Nodes.NodeBase) As Boolean
            Throw New NotImplementedException("CheckMixedObjectsMoveAllowed is not implemented in DatabaseProvider")
        End Function

        Public Overrides Function MixedObjectsMove(moveNodeList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), targetNode As GartaNia.Fundamentals.Model.Nodes.NodeBase, cultureName As String, emailGroupType As GartaNia.Fundamentals.Enums.EmailGroupType) As Boolean
            Throw New NotImplementedException("MixedObjectsMove is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace
