' Whether a node of a tree path is a root of the client's trees, as the main window (008
' GartaNiaExplorer.LocateDnoItems.vb) checks before it locates a path in its tree.

Namespace Model.Nodes
    Partial Public MustInherit Class NodeBase
        ''' <summary>True for a node without a parent: a tree root, under which the levels of a path combine.</summary>
        Public ReadOnly Property MinimumCombiner As Boolean
            Get
                Return Parent <= 0
            End Get
        End Property
    End Class
End Namespace
