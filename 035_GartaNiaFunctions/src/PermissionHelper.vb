Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Public Class PermissionHelper

    ''' <summary>
    '''  Check item shared to public
    ''' </summary>
    ''' <param name="nodeItem">GartaNia node</param>
    ''' <returns></returns>
    Public Shared Function CheckItemIsPublicAccess(nodeItem As NodeBase) As Boolean
        Dim isPublicAccess As Boolean = False
        Select Case nodeItem.NodeType
            Case NodeType.Document,
                 NodeType.Shortcut

                ' The type test guards against a NodeType that does not match the runtime class;
                ' such nodes count as not public.
                isPublicAccess = TypeOf nodeItem Is Fundamentals.Model.Nodes.Document AndAlso CType(nodeItem, Fundamentals.Model.Nodes.Document).PACReferenceId <> 0
            Case NodeType.File,
                 NodeType.FileShortcut

                isPublicAccess = TypeOf nodeItem Is Fundamentals.Model.Nodes.File AndAlso CType(nodeItem, Fundamentals.Model.Nodes.File).PACReferenceId <> 0
            Case NodeType.FileFolder
                isPublicAccess = TypeOf nodeItem Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(nodeItem, Fundamentals.Model.Nodes.FileFolder).PACReferenceId <> 0
        End Select
        ' Node types not listed stay False.
        Return isPublicAccess
    End Function
End Class
