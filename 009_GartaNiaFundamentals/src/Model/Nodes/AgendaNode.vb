' Base node for the agenda tree that shows the Agenda image. Its shared helpers build the virtual
' agenda root and load one level of agenda children through the provider.
Namespace Model.Nodes
    Public Class AgendaNode

        Inherits NodeBase

        Friend Sub New(provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.Agenda
            End Get
        End Property


        ''' <summary>
        ''' Passes the caller's parent id and type with NodeType.Agenda and TreeType.UserTree; every
        ''' other argument is fixed. A null provider throws.
        ''' </summary>
        Public Overloads Shared Function LoadTreeLevel(provider As Model.Provider, parentId As Integer, parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Agenda, Enums.TreeType.UserTree, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function

        ''' <summary>
        ''' Unlike LoadTreeLevel, this makes no null check on the provider. Parent is set to the
        ''' same virtual type the root is built with.
        ''' </summary>
        Public Overloads Shared Function LoadTreeRoot(provider As Model.Provider) As VirtualNode
            Dim root = New VirtualNode(provider, Enums.VirtualNodeType.Agenda)
            root.Name = Label.GetLabel("@Agenda_AgendaSystem")
            root.HasChildren = True
            root.Parent = CInt(Enums.VirtualNodeType.Agenda)
            Return root
        End Function

    End Class
End Namespace
